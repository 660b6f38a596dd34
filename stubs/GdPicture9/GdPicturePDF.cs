// Stand-in for GdPicturePDF of the GdPicture.NET 9 imaging SDK: real PDF files written and
// read through the NuGet package PDFsharp 6.2.4 (MIT). Pages are made, inserted, rotated and
// selected; images of GdPictureImaging handles are embedded (JPEG or lossless) and drawn in
// the caller's unit and origin; DrawImage places an image's lower-left corner at (x, y).
// PDFsharp writes whole files, so SaveToFileInc writes the whole document too. PDFsharp draws
// no pages, so showing and printing use the images this class placed on the pages, or, for a
// PDF read from disk, the first JPEG image of the page stretched over it; other pages are white.
// Print() goes to the system's default printer through System.Drawing.Printing.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Printing;
using System.IO;
using System.Linq;
using PdfSharp.Drawing;
using PdfSharp.Pdf;
using PdfSharp.Pdf.IO;

namespace GdPicture9
{
    public class GdPicturePDF : IDisposable
    {
        private sealed class Placed
        {
            public Bitmap Image;
            public RectangleF BoxPoints; // from the page's top-left corner, in points
        }

        private PdfDocument _doc;
        private int _page; // 0-based current page, -1 with none
        private GdPictureStatus _stat = GdPictureStatus.OK;
        private PdfMeasurementUnit _unit = PdfMeasurementUnit.PdfMeasurementUnitPoint;
        private PdfOrigin _origin = PdfOrigin.PdfOriginBottomLeft;
        private PdfCompression _colorCompression = PdfCompression.PdfCompressionFlate;
        private int _jpegQuality = 75;
        private readonly Dictionary<string, Bitmap> _images = new Dictionary<string, Bitmap>();
        private readonly Dictionary<string, XImage> _ximages = new Dictionary<string, XImage>();
        private readonly List<List<Placed>> _placed = new List<List<Placed>>();
        private int _printFrom, _printTo;
        private string _printName = "GdPicturePDF";

        public GdPictureStatus GetStat()
        {
            return _stat;
        }

        private GdPictureStatus Set(GdPictureStatus s)
        {
            _stat = s;
            return s;
        }

        private GdPictureStatus Set(Exception ex)
        {
            if (ex is FileNotFoundException || ex is DirectoryNotFoundException) return Set(GdPictureStatus.FileNotFound);
            if (ex is ArgumentException) return Set(GdPictureStatus.InvalidParameter);
            return Set(GdPictureStatus.GenericError);
        }

        private double ToPoints(double v)
        {
            // Only inches are converted here, and every other unit passes through as points, so
            // millimetres and centimetres are taken as points. GdPicture converts those units too.
            switch (_unit)
            {
                case PdfMeasurementUnit.PdfMeasurementUnitInch: return v * 72;
                default: return v;
            }
        }

        private double FromPoints(double v)
        {
            return v / ToPoints(1);
        }

        #region document

        public GdPictureStatus NewPDF()
        {
            CloseDocument();
            _doc = new PdfDocument();
            _doc.Info.Creator = "GdPicture9 stand-in (PDFsharp)";
            return Set(GdPictureStatus.OK);
        }

        /// <summary>
        /// The file is always read whole into memory and never kept open, whatever loadInMemory
        /// says, whereas GdPicture reads the document from the file as it needs it when
        /// loadInMemory is false.
        /// </summary>
        public GdPictureStatus LoadFromFile(string filePath, bool loadInMemory)
        {
            try
            {
                string path = PathHelper.Resolve(filePath);
                if (!File.Exists(path)) return Set(GdPictureStatus.FileNotFound);
                CloseDocument();
                MemoryStream ms = new MemoryStream(File.ReadAllBytes(path));
                _doc = PdfReader.Open(ms, PdfDocumentOpenMode.Modify);
                for (int i = 0; i < _doc.PageCount; i++) _placed.Add(new List<Placed>());
                _page = _doc.PageCount > 0 ? 0 : -1;
                return Set(GdPictureStatus.OK);
            }
            catch (Exception ex)
            {
                _doc = null;
                return Set(ex is FileNotFoundException ? GdPictureStatus.FileNotFound : GdPictureStatus.UnsupportedFormat);
            }
        }

        public GdPictureStatus SaveToFile(string filePath)
        {
            if (_doc == null) return Set(GdPictureStatus.NoDocumentLoaded);
            try
            {
                if (_doc.PageCount == 0)
                {
                    _doc.AddPage();
                    _placed.Add(new List<Placed>());
                }
                // PDFsharp freezes a document once saved: it is read back from the bytes
                // written, so that the caller can go on changing and saving it.
                byte[] bytes;
                using (MemoryStream ms = new MemoryStream())
                {
                    _doc.Save(ms, false);
                    bytes = ms.ToArray();
                }
                File.WriteAllBytes(PathHelper.ForWrite(filePath), bytes);
                _doc.Dispose();
                _doc = PdfReader.Open(new MemoryStream(bytes), PdfDocumentOpenMode.Modify);
                return Set(GdPictureStatus.OK);
            }
            catch (Exception ex)
            {
                return Set(ex);
            }
        }

        /// <summary>Saves the changes; PDFsharp writes the whole document.</summary>
        public GdPictureStatus SaveToFileInc(string filePath)
        {
            return SaveToFile(filePath);
        }

        public GdPictureStatus CloseDocument()
        {
            foreach (Bitmap b in _images.Values) b.Dispose();
            foreach (XImage x in _ximages.Values) x.Dispose();
            _images.Clear();
            _ximages.Clear();
            _placed.Clear();
            if (_doc != null) _doc.Dispose();
            _doc = null;
            _page = -1;
            return Set(GdPictureStatus.OK);
        }

        public void Dispose()
        {
            CloseDocument();
        }

        #endregion

        #region pages

        public int GetPageCount()
        {
            Set(_doc == null ? GdPictureStatus.NoDocumentLoaded : GdPictureStatus.OK);
            return _doc == null ? 0 : _doc.PageCount;
        }

        /// <summary>Makes the page (1 to the page count) the current one.</summary>
        public GdPictureStatus SelectPage(int pageNo)
        {
            if (_doc == null) return Set(GdPictureStatus.NoDocumentLoaded);
            if (pageNo < 1 || pageNo > _doc.PageCount) return Set(GdPictureStatus.PageNotFound);
            _page = pageNo - 1;
            return Set(GdPictureStatus.OK);
        }

        public GdPictureStatus SetOrigin(PdfOrigin origin)
        {
            _origin = origin;
            return Set(GdPictureStatus.OK);
        }

        public GdPictureStatus SetMeasurementUnit(PdfMeasurementUnit unit)
        {
            _unit = unit;
            return Set(GdPictureStatus.OK);
        }

        public GdPictureStatus SetCompressionForColorImage(PdfCompression compression)
        {
            _colorCompression = compression;
            return Set(GdPictureStatus.OK);
        }

        public GdPictureStatus SetJpegQuality(int quality)
        {
            _jpegQuality = Math.Max(1, Math.Min(100, quality));
            return Set(GdPictureStatus.OK);
        }

        /// <summary>Adds a page of that size (in the current unit) at the end and selects it.</summary>
        public GdPictureStatus NewPage(float width, float height)
        {
            return InsertPage(width, height, _doc == null ? 1 : _doc.PageCount + 1);
        }

        /// <summary>Inserts a page of that size at the position (1 to the page count + 1) and selects it.</summary>
        public GdPictureStatus InsertPage(float width, float height, int position)
        {
            if (_doc == null) return Set(GdPictureStatus.NoDocumentLoaded);
            if (position < 1 || position > _doc.PageCount + 1 || width <= 0 || height <= 0) return Set(GdPictureStatus.InvalidParameter);
            PdfPage page = _doc.Pages.Insert(position - 1);
            page.Width = XUnit.FromPoint(ToPoints(width));
            page.Height = XUnit.FromPoint(ToPoints(height));
            _placed.Insert(position - 1, new List<Placed>());
            _page = position - 1;
            return Set(GdPictureStatus.OK);
        }

        public float GetPageWidth()
        {
            if (_doc == null || _page < 0) { Set(GdPictureStatus.NoDocumentLoaded); return 0; }
            Set(GdPictureStatus.OK);
            return (float)FromPoints(_doc.Pages[_page].Width.Point);
        }

        public float GetPageHeight()
        {
            if (_doc == null || _page < 0) { Set(GdPictureStatus.NoDocumentLoaded); return 0; }
            Set(GdPictureStatus.OK);
            return (float)FromPoints(_doc.Pages[_page].Height.Point);
        }

        /// <summary>Turns the current page by the angle (a multiple of 90 degrees, clockwise).</summary>
        public GdPictureStatus RotatePage(int angle)
        {
            if (_doc == null || _page < 0) return Set(GdPictureStatus.NoDocumentLoaded);
            if (angle % 90 != 0) return Set(GdPictureStatus.InvalidParameter);
            PdfPage page = _doc.Pages[_page];
            page.Rotate = ((page.Rotate + angle) % 360 + 360) % 360;
            return Set(GdPictureStatus.OK);
        }

        #endregion

        #region images

        /// <summary>
        /// Embeds the image and returns its resource name. With drawOnPage the image is drawn:
        /// over the current page when nothing is on it yet, else on a new page of the image's size.
        /// </summary>
        public string AddImageFromGdPictureImage(int imageId, bool imageMask, bool drawOnPage)
        {
            // imageMask is never read in this stub, so the image is always embedded as an ordinary
            // image. In GdPicture, the flag asks for the image to be added as an image mask.
            if (_doc == null) { Set(GdPictureStatus.NoDocumentLoaded); return ""; }
            ImageEntry e = ImageStore.Get(imageId);
            if (e == null) { Set(GdPictureStatus.InvalidGdPictureImage); return ""; }
            try
            {
                Bitmap copy = Pixels.Copy(e.Bitmap);
                string name = "Image" + (_images.Count + 1);
                _images[name] = copy;
                // Only JPEG is told apart here. Any other compression set for colour images is
                // written losslessly as PNG data, where GdPicture would use the compression that
                // was chosen.
                _ximages[name] = PdfWriterHelper.ToXImage(copy, _colorCompression == PdfCompression.PdfCompressionJPEG, _jpegQuality);
                if (drawOnPage)
                {
                    double wPt = copy.Width / Dpi(copy.HorizontalResolution) * 72, hPt = copy.Height / Dpi(copy.VerticalResolution) * 72;
                    if (_page < 0 || _page >= _doc.PageCount || _placed[_page].Count > 0 || PageHasContent(_doc.Pages[_page]))
                    {
                        PdfPage page = _doc.AddPage();
                        page.Width = XUnit.FromPoint(wPt);
                        page.Height = XUnit.FromPoint(hPt);
                        _placed.Add(new List<Placed>());
                        _page = _doc.PageCount - 1;
                    }
                    PdfPage current = _doc.Pages[_page];
                    DrawPoints(name, new RectangleF(0, 0, (float)current.Width.Point, (float)current.Height.Point));
                }
                Set(GdPictureStatus.OK);
                return name;
            }
            catch (Exception ex)
            {
                Set(ex);
                return "";
            }
        }

        /// <summary>Draws an added image with its lower-left corner at (x, y), in the current unit and origin.</summary>
        public GdPictureStatus DrawImage(string imageName, float x, float y, float width, float height)
        {
            if (_doc == null || _page < 0) return Set(GdPictureStatus.NoDocumentLoaded);
            if (imageName == null || !_ximages.ContainsKey(imageName)) return Set(GdPictureStatus.InvalidParameter);
            try
            {
                double pageH = _doc.Pages[_page].Height.Point;
                double xPt = ToPoints(x), yPt = ToPoints(y), wPt = ToPoints(width), hPt = ToPoints(height);
                double bottomFromTop = _origin == PdfOrigin.PdfOriginTopLeft ? yPt : pageH - yPt;
                DrawPoints(imageName, new RectangleF((float)xPt, (float)(bottomFromTop - hPt), (float)wPt, (float)hPt));
                return Set(GdPictureStatus.OK);
            }
            catch (Exception ex)
            {
                return Set(ex);
            }
        }

        private void DrawPoints(string name, RectangleF box)
        {
            PdfPage page = _doc.Pages[_page];
            using (XGraphics g = XGraphics.FromPdfPage(page, XGraphicsPdfPageOptions.Append))
                g.DrawImage(_ximages[name], box.X, box.Y, box.Width, box.Height);
            _placed[_page].Add(new Placed { Image = _images[name], BoxPoints = box });
        }

        private static bool PageHasContent(PdfPage page)
        {
            try
            {
                return page.Contents.Elements.Count > 0;
            }
            catch (Exception)
            {
                return false;
            }
        }

        private static float Dpi(float r)
        {
            return r > 0 ? r : 96f;
        }

        #endregion

        #region showing and printing

        /// <summary>The page drawn at the resolution (see the top of the file for what is drawn).</summary>
        internal Bitmap RenderPage(int pageIndex, float dpi)
        {
            if (_doc == null || pageIndex < 0 || pageIndex >= _doc.PageCount) return null;
            PdfPage page = _doc.Pages[pageIndex];
            double wPt = page.Width.Point, hPt = page.Height.Point;
            int w = Math.Max(1, (int)Math.Round(wPt / 72 * dpi)), h = Math.Max(1, (int)Math.Round(hPt / 72 * dpi));
            Bitmap b = new Bitmap(w, h, PixelFormat.Format24bppRgb);
            b.SetResolution(dpi, dpi);
            using (Graphics g = Graphics.FromImage(b))
            {
                g.Clear(Color.White);
                g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic;
                List<Placed> placed = pageIndex < _placed.Count ? _placed[pageIndex] : new List<Placed>();
                if (placed.Count > 0)
                {
                    foreach (Placed p in placed)
                        using (Bitmap c = GdPictureImaging.AsColor(p.Image))
                            g.DrawImage(c, new RectangleF(p.BoxPoints.X / 72 * dpi, p.BoxPoints.Y / 72 * dpi, p.BoxPoints.Width / 72 * dpi, p.BoxPoints.Height / 72 * dpi));
                }
                else
                {
                    using (Bitmap img = PdfWriterHelper.FirstJpegOfPage(page))
                        if (img != null) g.DrawImage(img, new Rectangle(0, 0, w, h));
                }
            }
            int rot = ((page.Rotate % 360) + 360) % 360;
            if (rot == 0) return b;
            using (b)
                return Pixels.Write(GdPictureImaging.RotateFlip(Pixels.Read(b), (RotateFlipType)(rot / 90)), PixKind.Color24);
        }

        internal int CurrentPageIndex
        {
            get { return _page; }
        }

        internal PdfDocument Document
        {
            get { return _doc; }
        }

        /// <summary>Pages to print (1-based; 0 for the first or the last page means all).</summary>
        public GdPictureStatus PrintSetFromToPage(int fromPage, int toPage)
        {
            _printFrom = fromPage;
            _printTo = toPage;
            return Set(GdPictureStatus.OK);
        }

        public GdPictureStatus PrintSetDocumentName(string documentName)
        {
            _printName = documentName ?? "";
            return Set(GdPictureStatus.OK);
        }

        /// <summary>Prints the pages on the system's default printer.</summary>
        public GdPictureStatus Print()
        {
            if (_doc == null || _doc.PageCount == 0) return Set(GdPictureStatus.NoDocumentLoaded);
            int from = Math.Max(1, _printFrom), to = _printTo <= 0 ? _doc.PageCount : Math.Min(_printTo, _doc.PageCount);
            if (from > to) return Set(GdPictureStatus.InvalidParameter);
            try
            {
                int next = from - 1;
                using (PrintDocument pd = new PrintDocument())
                {
                    pd.DocumentName = _printName;
                    pd.PrintController = new StandardPrintController();
                    pd.PrintPage += (s, ev) =>
                    {
                        using (Bitmap b = RenderPage(next, 150))
                        {
                            Rectangle m = ev.MarginBounds;
                            double k = Math.Min(m.Width / (double)b.Width, m.Height / (double)b.Height);
                            ev.Graphics.DrawImage(b, new Rectangle(m.X, m.Y, (int)(b.Width * k), (int)(b.Height * k)));
                        }
                        next++;
                        ev.HasMorePages = next < to;
                    };
                    pd.Print();
                }
                return Set(GdPictureStatus.OK);
            }
            catch (Exception)
            {
                return Set(GdPictureStatus.PrinterError);
            }
        }

        #endregion
    }

    internal static class PdfWriterHelper
    {
        /// <summary>The bitmap as a PDFsharp image: JPEG when asked for a colour image, else lossless PNG.</summary>
        public static XImage ToXImage(Bitmap b, bool jpeg, int quality)
        {
            MemoryStream ms = new MemoryStream();
            PixKind kind = Pixels.KindOf(b);
            if (jpeg && (kind == PixKind.Color24 || kind == PixKind.Color32))
            {
                using (EncoderParameters ps = new EncoderParameters(1))
                {
                    ps.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, (long)quality);
                    using (Bitmap c = GdPictureImaging.AsColor(b)) c.Save(ms, GdPictureImaging.Codec(ImageFormat.Jpeg), ps);
                }
            }
            else
            {
                using (Bitmap c = kind == PixKind.Bitonal1 || kind == PixKind.Gray8 ? Pixels.Write(Pixels.Read(b), PixKind.Gray8) : GdPictureImaging.AsColor(b))
                    c.Save(ms, ImageFormat.Png);
            }
            ms.Position = 0;
            return XImage.FromStream(ms);
        }

        public static void SaveImageAsPdf(Bitmap b, string path, bool pdfA, string title, string author, string subject, string keywords, string creator)
        {
            using (PdfDocument doc = new PdfDocument())
            {
                if (pdfA)
                {
                    try { doc.SetPdfA(); } catch (Exception) { }
                }
                doc.Info.Title = title ?? "";
                doc.Info.Author = author ?? "";
                doc.Info.Subject = subject ?? "";
                doc.Info.Keywords = keywords ?? "";
                doc.Info.Creator = creator ?? "";
                PdfPage page = doc.AddPage();
                double wPt = b.Width / (b.HorizontalResolution > 0 ? b.HorizontalResolution : 96) * 72;
                double hPt = b.Height / (b.VerticalResolution > 0 ? b.VerticalResolution : 96) * 72;
                page.Width = XUnit.FromPoint(wPt);
                page.Height = XUnit.FromPoint(hPt);
                PixKind kind = Pixels.KindOf(b);
                using (XImage x = ToXImage(b, kind == PixKind.Color24 || kind == PixKind.Color32, 90))
                using (XGraphics g = XGraphics.FromPdfPage(page))
                    g.DrawImage(x, 0, 0, wPt, hPt);
                doc.Save(path);
            }
        }

        /// <summary>The first JPEG image among the page's resources, or null.</summary>
        public static Bitmap FirstJpegOfPage(PdfPage page)
        {
            try
            {
                PdfDictionary xobjects = page.Resources.Elements.GetDictionary("/XObject");
                if (xobjects == null) return null;
                foreach (string key in xobjects.Elements.Keys.ToList())
                {
                    PdfDictionary img = xobjects.Elements.GetDictionary(key);
                    if (img == null || img.Elements.GetName("/Subtype") != "/Image" || img.Stream == null) continue;
                    PdfItem filter = img.Elements["/Filter"];
                    if (filter == null || !filter.ToString().Contains("/DCTDecode")) continue;
                    using (MemoryStream ms = new MemoryStream(img.Stream.Value))
                    using (Image i = Image.FromStream(ms))
                    using (Bitmap nb = new Bitmap(i))
                        return Pixels.Copy(nb);
                }
            }
            catch (Exception) { }
            return null;
        }
    }
}
