// Stand-in for GdPictureImaging of the GdPicture.NET 9 imaging SDK: the members the project's
// code calls, written from those calls. Images are integer handles over System.Drawing bitmaps
// (ImageStore.cs); every call leaves its result in GetStat. The region of interest (SetROI) is
// kept per instance and limits the recognition calls (OCR, barcodes) to that area.
// Saving: JPEG, PNG, BMP and GIF are written by System.Drawing, TIFF by the NuGet package
// BitMiracle.LibTiff.NET (TiffWriter.cs); the formats this machine has no encoder for are
// written as the nearest one it has: J2K and JP2 as PNG (lossless), JBIG2 as a CCITT4
// black-and-white TIFF, WMF as PNG. SaveAsPDF goes through PDFsharp (GdPicturePDF.cs).
// Multipage TIFF files are read page by page (TiffSelectPage); SaveAsTIFF writes the current page.
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;

namespace GdPicture9
{
    public partial class GdPictureImaging
    {
        private GdPictureStatus _stat = GdPictureStatus.OK;
        private Rectangle _roi = Rectangle.Empty;

        /// <summary>Status of the last call made on this instance.</summary>
        public GdPictureStatus GetStat()
        {
            return _stat;
        }

        /// <summary>Version of the library this stands in for (9.x).</summary>
        public double GetVersion()
        {
            // A fixed 9.0 in this stub, whatever the build, unlike the real library, which reports
            // the version number of the build that is loaded.
            return 9.0;
        }

        public Color ARGB(int alpha, int red, int green, int blue)
        {
            return Color.FromArgb(alpha, red, green, blue);
        }

        #region handles and internal helpers

        private ImageEntry Entry(int id)
        {
            ImageEntry e = ImageStore.Get(id);
            _stat = e == null ? GdPictureStatus.InvalidGdPictureImage : GdPictureStatus.OK;
            return e;
        }

        private GdPictureStatus Fail(GdPictureStatus s)
        {
            _stat = s;
            return s;
        }

        private GdPictureStatus Fail(Exception ex)
        {
            if (ex is FileNotFoundException || ex is DirectoryNotFoundException) return Fail(GdPictureStatus.FileNotFound);
            if (ex is OutOfMemoryException) return Fail(GdPictureStatus.OutOfMemory);
            if (ex is ArgumentException) return Fail(GdPictureStatus.InvalidParameter);
            return Fail(GdPictureStatus.GenericError);
        }

        /// <summary>Runs a pixel operation on the image's current page and stores the result.</summary>
        private GdPictureStatus Apply(int id, Func<Pix, Pix> op, PixKind? kind = null)
        {
            ImageEntry e = Entry(id);
            if (e == null) return _stat;
            try
            {
                PixKind k = kind ?? Pixels.KindOf(e.Bitmap);
                Pix p = op(Pixels.Read(e.Bitmap));
                e.Bitmap = Pixels.Write(p, k);
                return Fail(GdPictureStatus.OK);
            }
            catch (Exception ex)
            {
                return Fail(ex);
            }
        }

        /// <summary>Pixels of the image limited to the region of interest, if one is set.</summary>
        internal Pix ReadRoi(ImageEntry e, out Rectangle area)
        {
            Pix p = Pixels.Read(e.Bitmap);
            area = new Rectangle(0, 0, p.W, p.H);
            if (_roi.Width > 0 && _roi.Height > 0)
            {
                Rectangle r = Rectangle.Intersect(area, _roi);
                if (r.Width > 0 && r.Height > 0)
                {
                    area = r;
                    return Pixels.Crop(p, r.X, r.Y, r.Width, r.Height);
                }
            }
            return p;
        }

        private static bool ClampArea(int w, int h, ref int left, ref int top, ref int width, ref int height)
        {
            Rectangle r = Rectangle.Intersect(new Rectangle(0, 0, w, h), new Rectangle(left, top, width, height));
            if (r.Width <= 0 || r.Height <= 0) return false;
            left = r.X; top = r.Y; width = r.Width; height = r.Height;
            return true;
        }

        #endregion

        #region creating and releasing images

        public int CreateGdPictureImageFromFile(string filePath)
        {
            try
            {
                string path = PathHelper.Resolve(filePath);
                if (!File.Exists(path))
                {
                    Fail(GdPictureStatus.FileNotFound);
                    return 0;
                }
                ImageEntry e;
                using (FileStream fs = File.OpenRead(path)) e = ImageStore.Load(fs);
                e.SourcePath = path;
                Fail(GdPictureStatus.OK);
                return ImageStore.Add(e);
            }
            catch (Exception)
            {
                // System.Drawing reports a file it cannot decode as a bad argument or as out of memory.
                Fail(GdPictureStatus.UnsupportedFormat);
                return 0;
            }
        }

        public int CreateGdPictureImageFromStream(Stream stream)
        {
            try
            {
                if (stream == null) { Fail(GdPictureStatus.InvalidParameter); return 0; }
                if (stream.CanSeek) stream.Position = 0;
                ImageEntry e = ImageStore.Load(stream);
                Fail(GdPictureStatus.OK);
                return ImageStore.Add(e);
            }
            catch (Exception)
            {
                Fail(GdPictureStatus.UnsupportedFormat);
                return 0;
            }
        }

        public int CreateGdPictureImageFromBitmap(Bitmap bitmap)
        {
            try
            {
                if (bitmap == null) { Fail(GdPictureStatus.InvalidParameter); return 0; }
                int id = ImageStore.Add(Pixels.Copy(bitmap));
                Fail(GdPictureStatus.OK);
                return id;
            }
            catch (Exception ex)
            {
                Fail(ex);
                return 0;
            }
        }

        /// <summary>Opens every page of a (multipage) TIFF; TiffSelectPage moves between them.</summary>
        public int TiffCreateMultiPageFromFileICM(string filePath)
        {
            return CreateGdPictureImageFromFile(filePath);
        }

        /// <summary>Accepted; SaveAsTIFF writes the image's current page either way.</summary>
        public GdPictureStatus TiffOpenMultiPageForWrite(bool openForWrite)
        {
            return Fail(GdPictureStatus.OK);
        }

        public int TiffGetPageCount(int imageId)
        {
            ImageEntry e = Entry(imageId);
            return e == null ? 0 : e.Pages.Count;
        }

        /// <summary>Selects the page (1 to the page count) the next calls work on.</summary>
        public GdPictureStatus TiffSelectPage(int imageId, int page)
        {
            ImageEntry e = Entry(imageId);
            if (e == null) return _stat;
            if (page < 1 || page > e.Pages.Count) return Fail(GdPictureStatus.PageNotFound);
            e.CurrentPage = page - 1;
            return Fail(GdPictureStatus.OK);
        }

        public int CreateClonedGdPictureImage(int imageId)
        {
            ImageEntry e = Entry(imageId);
            if (e == null) return 0;
            try
            {
                ImageEntry c = new ImageEntry { Compression = e.Compression, SourcePath = e.SourcePath };
                c.Pages.Add(Pixels.Copy(e.Bitmap));
                return ImageStore.Add(c);
            }
            catch (Exception ex)
            {
                Fail(ex);
                return 0;
            }
        }

        public int CreateClonedGdPictureImageI(int imageId)
        {
            return CreateClonedGdPictureImage(imageId);
        }

        /// <summary>A new image holding the given area (clipped to the image).</summary>
        public int CreateClonedGdPictureImageArea(int imageId, int left, int top, int width, int height)
        {
            ImageEntry e = Entry(imageId);
            if (e == null) return 0;
            try
            {
                Bitmap b = e.Bitmap;
                if (!ClampArea(b.Width, b.Height, ref left, ref top, ref width, ref height))
                {
                    Fail(GdPictureStatus.InvalidParameter);
                    return 0;
                }
                Pix p = Pixels.Read(b, new Rectangle(left, top, width, height));
                ImageEntry c = new ImageEntry { Compression = e.Compression };
                c.Pages.Add(Pixels.Write(p, Pixels.KindOf(b)));
                return ImageStore.Add(c);
            }
            catch (Exception ex)
            {
                Fail(ex);
                return 0;
            }
        }

        public int CreateNewGdPictureImage(int width, int height, short bitDepth, Color backColor)
        {
            PixelFormat f;
            switch (bitDepth)
            {
                case 1: f = PixelFormat.Format1bppIndexed; break;
                case 8: f = PixelFormat.Format8bppIndexed; break;
                case 32: f = PixelFormat.Format32bppArgb; break;
                default: f = PixelFormat.Format24bppRgb; break;
            }
            return CreateNewGdPictureImage(width, height, f, backColor);
        }

        public int CreateNewGdPictureImage(int width, int height, PixelFormat pixelFormat, Color backColor)
        {
            try
            {
                if (width <= 0 || height <= 0) { Fail(GdPictureStatus.InvalidParameter); return 0; }
                Pix p = new Pix(width, height);
                for (int i = 0; i < p.D.Length; i += 4)
                {
                    p.D[i] = backColor.B; p.D[i + 1] = backColor.G; p.D[i + 2] = backColor.R; p.D[i + 3] = backColor.A;
                }
                PixKind k = pixelFormat == PixelFormat.Format1bppIndexed ? PixKind.Bitonal1
                    : pixelFormat == PixelFormat.Format8bppIndexed ? PixKind.Gray8
                    : Image.IsAlphaPixelFormat(pixelFormat) ? PixKind.Color32 : PixKind.Color24;
                Fail(GdPictureStatus.OK);
                return ImageStore.Add(Pixels.Write(p, k));
            }
            catch (Exception ex)
            {
                Fail(ex);
                return 0;
            }
        }

        public GdPictureStatus ReleaseGdPictureImage(int imageId)
        {
            return Fail(ImageStore.Release(imageId) ? GdPictureStatus.OK : GdPictureStatus.InvalidGdPictureImage);
        }

        /// <summary>The image's own bitmap (not a copy): callers clone it when they keep it.</summary>
        public Bitmap GetBitmapFromGdPictureImage(int imageId)
        {
            ImageEntry e = Entry(imageId);
            return e == null ? null : e.Bitmap;
        }

        public int GetResizedGdPictureImage(int imageId, int newWidth, int newHeight, InterpolationMode interpolation)
        {
            ImageEntry e = Entry(imageId);
            if (e == null) return 0;
            try
            {
                if (newWidth <= 0 || newHeight <= 0) { Fail(GdPictureStatus.InvalidParameter); return 0; }
                return ImageStore.Add(Resized(e.Bitmap, newWidth, newHeight, interpolation));
            }
            catch (Exception ex)
            {
                Fail(ex);
                return 0;
            }
        }

        #endregion

        #region sizes and resolutions

        public int GetWidth(int imageId)
        {
            ImageEntry e = Entry(imageId);
            return e == null ? 0 : e.Bitmap.Width;
        }

        public int GetHeight(int imageId)
        {
            ImageEntry e = Entry(imageId);
            return e == null ? 0 : e.Bitmap.Height;
        }

        public float GetHorizontalResolution(int imageId)
        {
            ImageEntry e = Entry(imageId);
            return e == null ? 0 : e.Bitmap.HorizontalResolution;
        }

        public float GetVerticalResolution(int imageId)
        {
            ImageEntry e = Entry(imageId);
            return e == null ? 0 : e.Bitmap.VerticalResolution;
        }

        public GdPictureStatus SetHorizontalResolution(int imageId, float resolution)
        {
            ImageEntry e = Entry(imageId);
            if (e == null) return _stat;
            if (resolution <= 0) return Fail(GdPictureStatus.InvalidParameter);
            e.Bitmap.SetResolution(resolution, e.Bitmap.VerticalResolution);
            return Fail(GdPictureStatus.OK);
        }

        public GdPictureStatus SetVerticalResolution(int imageId, float resolution)
        {
            ImageEntry e = Entry(imageId);
            if (e == null) return _stat;
            if (resolution <= 0) return Fail(GdPictureStatus.InvalidParameter);
            e.Bitmap.SetResolution(e.Bitmap.HorizontalResolution, resolution);
            return Fail(GdPictureStatus.OK);
        }

        public float GetWidthInches(int imageId)
        {
            ImageEntry e = Entry(imageId);
            if (e == null) return 0;
            float r = e.Bitmap.HorizontalResolution;
            return e.Bitmap.Width / (r > 0 ? r : 96f);
        }

        public float GetHeightInches(int imageId)
        {
            ImageEntry e = Entry(imageId);
            if (e == null) return 0;
            float r = e.Bitmap.VerticalResolution;
            return e.Bitmap.Height / (r > 0 ? r : 96f);
        }

        public int GetBitDepth(int imageId)
        {
            ImageEntry e = Entry(imageId);
            if (e == null) return 0;
            return Image.GetPixelFormatSize(e.Bitmap.PixelFormat);
        }

        public TiffCompression GetTiffCompression(int imageId)
        {
            ImageEntry e = Entry(imageId);
            return e == null ? TiffCompression.TiffCompressionAUTO : e.Compression;
        }

        public DocumentFormat GetDocumentFormatFromFile(string filePath)
        {
            try
            {
                byte[] h = new byte[8];
                int n;
                using (FileStream fs = File.OpenRead(PathHelper.Resolve(filePath))) n = fs.Read(h, 0, h.Length);
                Fail(GdPictureStatus.OK);
                if (n >= 4 && h[0] == '%' && h[1] == 'P' && h[2] == 'D' && h[3] == 'F') return DocumentFormat.DocumentFormatPDF;
                if (n >= 3 && h[0] == 0xFF && h[1] == 0xD8 && h[2] == 0xFF) return DocumentFormat.DocumentFormatJPEG;
                if (n >= 4 && h[0] == 0x89 && h[1] == 'P' && h[2] == 'N' && h[3] == 'G') return DocumentFormat.DocumentFormatPNG;
                if (n >= 4 && ((h[0] == 'I' && h[1] == 'I' && h[2] == 42) || (h[0] == 'M' && h[1] == 'M' && h[3] == 42))) return DocumentFormat.DocumentFormatTIFF;
                if (n >= 3 && h[0] == 'G' && h[1] == 'I' && h[2] == 'F') return DocumentFormat.DocumentFormatGIF;
                if (n >= 2 && h[0] == 'B' && h[1] == 'M') return DocumentFormat.DocumentFormatBMP;
                if (n >= 4 && h[0] == 0xD7 && h[1] == 0xCD && h[2] == 0xC6 && h[3] == 0x9A) return DocumentFormat.DocumentFormatWMF;
                if (n >= 8 && h[4] == 'j' && h[5] == 'P') return DocumentFormat.DocumentFormatJP2;
                // Only the eight signatures above are recognised in this stub. Every other file
                // gives UNKNOWN with status OK, including the many other document and image
                // formats that the real library identifies.
                return DocumentFormat.DocumentFormatUNKNOWN;
            }
            catch (Exception ex)
            {
                Fail(ex);
                return DocumentFormat.DocumentFormatUNKNOWN;
            }
        }

        #endregion

        #region saving

        public GdPictureStatus SaveAsJPEG(int imageId, string filePath, int quality = 95)
        {
            ImageEntry e = Entry(imageId);
            if (e == null) return _stat;
            try
            {
                ImageCodecInfo codec = Codec(ImageFormat.Jpeg);
                using (EncoderParameters ps = new EncoderParameters(1))
                {
                    ps.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, (long)Math.Max(1, Math.Min(100, quality)));
                    using (Bitmap b = AsColor(e.Bitmap))
                        WriteFile(filePath, ms =>
                        {
                            b.Save(ms, codec, ps);
                            // libgdiplus writes the JFIF header without the resolution: set it (dots per inch).
                            byte[] h = ((MemoryStream)ms).GetBuffer();
                            if (ms.Length > 18 && h[6] == 'J' && h[7] == 'F' && h[8] == 'I' && h[9] == 'F')
                            {
                                int x = (int)Math.Round(e.Bitmap.HorizontalResolution), y = (int)Math.Round(e.Bitmap.VerticalResolution);
                                h[13] = 1; h[14] = (byte)(x >> 8); h[15] = (byte)x; h[16] = (byte)(y >> 8); h[17] = (byte)y;
                            }
                        });
                }
                return Fail(GdPictureStatus.OK);
            }
            catch (Exception ex)
            {
                return Fail(ex);
            }
        }

        /// <summary>
        /// Writes the current page as a TIFF (BitMiracle.LibTiff.NET). CCITT3/CCITT4 take only
        /// black-and-white images (status InvalidParameter for others); AUTO is CCITT4 for those
        /// and LZW for the rest; JPEG is LZW for black-and-white images.
        /// </summary>
        public GdPictureStatus SaveAsTIFF(int imageId, string filePath, TiffCompression compression = TiffCompression.TiffCompressionAUTO, int jpegQuality = 75)
        {
            ImageEntry e = Entry(imageId);
            if (e == null) return _stat;
            try
            {
                return Fail(TiffWriter.Save(e.Bitmap, PathHelper.ForWrite(filePath), compression, jpegQuality));
            }
            catch (Exception ex)
            {
                return Fail(ex);
            }
        }

        public GdPictureStatus SaveAsPNG(int imageId, string filePath)
        {
            return SaveAs(imageId, filePath, ImageFormat.Png);
        }

        public GdPictureStatus SaveAsBMP(int imageId, string filePath)
        {
            return SaveAs(imageId, filePath, ImageFormat.Bmp);
        }

        public GdPictureStatus SaveAsGIF(int imageId, string filePath)
        {
            return SaveAs(imageId, filePath, ImageFormat.Gif);
        }

        /// <summary>No JPEG 2000 encoder on this machine: written as PNG (lossless).</summary>
        public GdPictureStatus SaveAsJ2K(int imageId, string filePath)
        {
            return SaveAs(imageId, filePath, ImageFormat.Png);
        }

        /// <summary>No JPEG 2000 encoder on this machine: written as PNG (lossless).</summary>
        public GdPictureStatus SaveAsJP2(int imageId, string filePath)
        {
            return SaveAs(imageId, filePath, ImageFormat.Png);
        }

        /// <summary>No JBIG2 encoder on this machine: written as a black-and-white CCITT4 TIFF.</summary>
        public GdPictureStatus SaveAsJBIG2(int imageId, string filePath)
        {
            ImageEntry e = Entry(imageId);
            if (e == null) return _stat;
            try
            {
                using (Bitmap bw = Pixels.Write(Pixels.Read(e.Bitmap), PixKind.Bitonal1))
                    return Fail(TiffWriter.Save(bw, PathHelper.ForWrite(filePath), TiffCompression.TiffCompressionCCITT4, 0));
            }
            catch (Exception ex)
            {
                return Fail(ex);
            }
        }

        /// <summary>No metafile encoder on this machine: written as PNG.</summary>
        public GdPictureStatus SaveAsWMF(int imageId, string filePath)
        {
            return SaveAs(imageId, filePath, ImageFormat.Png);
        }

        private GdPictureStatus SaveAs(int imageId, string filePath, ImageFormat format)
        {
            ImageEntry e = Entry(imageId);
            if (e == null) return _stat;
            try
            {
                WriteFile(filePath, ms => e.Bitmap.Save(ms, format));
                return Fail(GdPictureStatus.OK);
            }
            catch (Exception)
            {
                try
                {
                    using (Bitmap b = AsColor(e.Bitmap)) WriteFile(filePath, ms => b.Save(ms, format));
                    return Fail(GdPictureStatus.OK);
                }
                catch (Exception ex)
                {
                    return Fail(ex);
                }
            }
        }

        /// <summary>A one-page PDF holding the image at its size in inches (PDFsharp).</summary>
        public GdPictureStatus SaveAsPDF(int imageId, string filePath, bool pdfA, string title, string author,
                                         string subject, string keywords, string creator)
        {
            ImageEntry e = Entry(imageId);
            if (e == null) return _stat;
            try
            {
                PdfWriterHelper.SaveImageAsPdf(e.Bitmap, PathHelper.ForWrite(filePath), pdfA, title, author, subject, keywords, creator);
                return Fail(GdPictureStatus.OK);
            }
            catch (Exception ex)
            {
                return Fail(ex);
            }
        }

        /// <summary>Encodes into memory first, so that a failed encoding leaves no partial file.</summary>
        private static void WriteFile(string filePath, Action<Stream> encode)
        {
            using (MemoryStream ms = new MemoryStream())
            {
                encode(ms);
                File.WriteAllBytes(PathHelper.ForWrite(filePath), ms.ToArray());
            }
        }

        internal static ImageCodecInfo Codec(ImageFormat f)
        {
            return ImageCodecInfo.GetImageEncoders().First(c => c.FormatID == f.Guid);
        }

        /// <summary>A 24-bit copy (encoders such as JPEG take no indexed bitmaps).</summary>
        internal static Bitmap AsColor(Bitmap b)
        {
            Pix p = Pixels.Read(b);
            return Pixels.Write(p, PixKind.Color24);
        }

        #endregion

        #region geometry

        public GdPictureStatus Crop(int imageId, int left, int top, int width, int height)
        {
            ImageEntry e = Entry(imageId);
            if (e == null) return _stat;
            if (!ClampArea(e.Bitmap.Width, e.Bitmap.Height, ref left, ref top, ref width, ref height))
                return Fail(GdPictureStatus.InvalidParameter);
            return Apply(imageId, p => Pixels.Crop(p, left, top, width, height));
        }

        public GdPictureStatus Rotate(int imageId, RotateFlipType rotation)
        {
            return Apply(imageId, p => RotateFlip(p, rotation));
        }

        internal static Pix RotateFlip(Pix p, RotateFlipType rotation)
        {
            int quarter = (int)rotation & 3;
            bool flipX = (int)rotation >= 4;
            Pix r = p;
            if (quarter != 0)
            {
                bool swap = quarter != 2;
                r = new Pix(swap ? p.H : p.W, swap ? p.W : p.H) { DpiX = swap ? p.DpiY : p.DpiX, DpiY = swap ? p.DpiX : p.DpiY };
                for (int y = 0; y < p.H; y++)
                    for (int x = 0; x < p.W; x++)
                    {
                        int nx, ny;
                        if (quarter == 1) { nx = p.H - 1 - y; ny = x; }
                        else if (quarter == 2) { nx = p.W - 1 - x; ny = p.H - 1 - y; }
                        else { nx = y; ny = p.W - 1 - x; }
                        Buffer.BlockCopy(p.D, (y * p.W + x) * 4, r.D, (ny * r.W + nx) * 4, 4);
                    }
            }
            if (flipX)
            {
                Pix f = new Pix(r.W, r.H) { DpiX = r.DpiX, DpiY = r.DpiY };
                for (int y = 0; y < r.H; y++)
                    for (int x = 0; x < r.W; x++)
                        Buffer.BlockCopy(r.D, (y * r.W + x) * 4, f.D, (y * r.W + (r.W - 1 - x)) * 4, 4);
                r = f;
            }
            return r;
        }

        /// <summary>Resizes by a percentage of the current size; the resolution tag is kept.</summary>
        public GdPictureStatus Scale(int imageId, float scalePercent, InterpolationMode interpolation)
        {
            ImageEntry e = Entry(imageId);
            if (e == null) return _stat;
            if (scalePercent <= 0) return Fail(GdPictureStatus.InvalidParameter);
            int w = Math.Max(1, (int)Math.Round(e.Bitmap.Width * scalePercent / 100.0));
            int h = Math.Max(1, (int)Math.Round(e.Bitmap.Height * scalePercent / 100.0));
            return ResizeTo(e, w, h, interpolation);
        }

        /// <summary>Resizes to the given width, keeping the aspect ratio; the resolution tag is kept.</summary>
        public GdPictureStatus ResizeWidthRatio(int imageId, int newWidth, InterpolationMode interpolation)
        {
            ImageEntry e = Entry(imageId);
            if (e == null) return _stat;
            if (newWidth <= 0) return Fail(GdPictureStatus.InvalidParameter);
            int h = Math.Max(1, (int)Math.Round(e.Bitmap.Height * (double)newWidth / e.Bitmap.Width));
            return ResizeTo(e, newWidth, h, interpolation);
        }

        private GdPictureStatus ResizeTo(ImageEntry e, int w, int h, InterpolationMode interpolation)
        {
            try
            {
                e.Bitmap = Resized(e.Bitmap, w, h, interpolation);
                return Fail(GdPictureStatus.OK);
            }
            catch (Exception ex)
            {
                return Fail(ex);
            }
        }

        internal static Bitmap Resized(Bitmap src, int w, int h, InterpolationMode interpolation)
        {
            PixKind kind = Pixels.KindOf(src);
            using (Bitmap color = AsColor(src))
            {
                Bitmap dst = new Bitmap(w, h, PixelFormat.Format24bppRgb);
                using (Graphics g = Graphics.FromImage(dst))
                {
                    g.InterpolationMode = interpolation == InterpolationMode.Invalid ? InterpolationMode.HighQualityBicubic : interpolation;
                    g.PixelOffsetMode = PixelOffsetMode.HighQuality;
                    using (ImageAttributes ia = new ImageAttributes())
                    {
                        ia.SetWrapMode(WrapMode.TileFlipXY);
                        g.DrawImage(color, new Rectangle(0, 0, w, h), 0, 0, color.Width, color.Height, GraphicsUnit.Pixel, ia);
                    }
                }
                dst.SetResolution(src.HorizontalResolution, src.VerticalResolution);
                if (kind == PixKind.Color24 || kind == PixKind.Color32) return dst;
                using (dst) return Pixels.Write(Pixels.Read(dst), kind);
            }
        }

        public GdPictureStatus DrawGdPictureImage(int sourceImageId, int destImageId, int destLeft, int destTop,
                                                  int destWidth, int destHeight, InterpolationMode interpolation)
        {
            ImageEntry s = Entry(sourceImageId);
            if (s == null) return _stat;
            ImageEntry d = Entry(destImageId);
            if (d == null) return _stat;
            try
            {
                PixKind kind = Pixels.KindOf(d.Bitmap);
                Bitmap canvas = AsColor(d.Bitmap);
                using (Bitmap src = AsColor(s.Bitmap))
                using (Graphics g = Graphics.FromImage(canvas))
                {
                    g.InterpolationMode = interpolation == InterpolationMode.Invalid ? InterpolationMode.HighQualityBicubic : interpolation;
                    g.DrawImage(src, new Rectangle(destLeft, destTop, destWidth, destHeight), 0, 0, src.Width, src.Height, GraphicsUnit.Pixel);
                }
                canvas.SetResolution(d.Bitmap.HorizontalResolution, d.Bitmap.VerticalResolution);
                if (kind == PixKind.Color24) d.Bitmap = canvas;
                else using (canvas) d.Bitmap = Pixels.Write(Pixels.Read(canvas), kind);
                return Fail(GdPictureStatus.OK);
            }
            catch (Exception ex)
            {
                return Fail(ex);
            }
        }

        public GdPictureStatus DrawRectangle(int imageId, int left, int top, int width, int height, int penWidth, Color color, bool antiAlias)
        {
            ImageEntry e = Entry(imageId);
            if (e == null) return _stat;
            try
            {
                PixKind kind = Pixels.KindOf(e.Bitmap);
                Bitmap canvas = AsColor(e.Bitmap);
                using (Graphics g = Graphics.FromImage(canvas))
                using (Pen pen = new Pen(color, Math.Max(1, penWidth)))
                {
                    g.SmoothingMode = antiAlias ? SmoothingMode.AntiAlias : SmoothingMode.None;
                    g.DrawRectangle(pen, left, top, width, height);
                }
                canvas.SetResolution(e.Bitmap.HorizontalResolution, e.Bitmap.VerticalResolution);
                // Colours are what the caller draws: a grey or bitonal image becomes a colour one.
                e.Bitmap = kind == PixKind.Color32 ? Pixels.Write(Pixels.Read(canvas), kind) : canvas;
                return Fail(GdPictureStatus.OK);
            }
            catch (Exception ex)
            {
                return Fail(ex);
            }
        }

        #endregion

        #region pixels, colours and histograms

        public Color PixelGetColor(int imageId, int x, int y)
        {
            ImageEntry e = Entry(imageId);
            if (e == null) return Color.Empty;
            if (x < 0 || y < 0 || x >= e.Bitmap.Width || y >= e.Bitmap.Height)
            {
                Fail(GdPictureStatus.InvalidParameter);
                return Color.Empty;
            }
            Color c = e.Bitmap.GetPixel(x, y);
            return Color.FromArgb(c.A, c.R, c.G, c.B);
        }

        /// <summary>Copies the area's pixels into the array: 4 bytes a pixel (blue, green, red, alpha), rows packed.</summary>
        public GdPictureStatus GetPixelArrayByte(int imageId, ref byte[] pixels, int left, int top, int width, int height)
        {
            ImageEntry e = Entry(imageId);
            if (e == null) return _stat;
            try
            {
                Pix p = Pixels.Read(e.Bitmap);
                if (left < 0 || top < 0 || width <= 0 || height <= 0 || left + width > p.W || top + height > p.H)
                    return Fail(GdPictureStatus.InvalidParameter);
                if (pixels == null || pixels.Length < width * height * 4) pixels = new byte[width * height * 4];
                for (int y = 0; y < height; y++)
                    Buffer.BlockCopy(p.D, ((top + y) * p.W + left) * 4, pixels, y * width * 4, width * 4);
                return Fail(GdPictureStatus.OK);
            }
            catch (Exception ex)
            {
                return Fail(ex);
            }
        }

        /// <summary>Number of pixels of exactly that colour (alpha ignored).</summary>
        public int CountColor(int imageId, Color color)
        {
            ImageEntry e = Entry(imageId);
            if (e == null) return 0;
            Pix p = Pixels.Read(e.Bitmap);
            int n = 0;
            for (int i = 0; i < p.D.Length; i += 4)
                if (p.D[i] == color.B && p.D[i + 1] == color.G && p.D[i + 2] == color.R) n++;
            return n;
        }

        public bool IsBitonal(int imageId)
        {
            ImageEntry e = Entry(imageId);
            if (e == null) return false;
            if (e.Bitmap.PixelFormat == PixelFormat.Format1bppIndexed) return true;
            Pix p = Pixels.Read(e.Bitmap);
            for (int i = 0; i < p.D.Length; i += 4)
            {
                byte b = p.D[i];
                if ((b != 0 && b != 255) || p.D[i + 1] != b || p.D[i + 2] != b) return false;
            }
            return true;
        }

        public bool IsGrayscale(int imageId)
        {
            ImageEntry e = Entry(imageId);
            if (e == null) return false;
            Pix p = Pixels.Read(e.Bitmap);
            for (int i = 0; i < p.D.Length; i += 4)
                if (p.D[i] != p.D[i + 1] || p.D[i + 1] != p.D[i + 2]) return false;
            return true;
        }

        /// <summary>
        /// True when at least confidence % of the pixels are background: light pixels, or dark
        /// ones when darkBackground is set.
        /// </summary>
        public bool IsBlank(int imageId, float confidence = 99, bool darkBackground = false)
        {
            ImageEntry e = Entry(imageId);
            if (e == null) return false;
            Pix p = Pixels.Read(e.Bitmap);
            long n = (long)p.W * p.H, background = 0;
            for (int y = 0; y < p.H; y++)
                for (int x = 0; x < p.W; x++)
                {
                    bool light = p.Lum(x, y) >= 128;
                    if (light != darkBackground) background++;
                }
            return n > 0 && background * 100.0 / n >= confidence;
        }

        /// <summary>Counts of each of the 256 values of alpha, red, green and blue.</summary>
        public GdPictureStatus HistogramGetARGB(int imageId, ref int[] alpha, ref int[] red, ref int[] green, ref int[] blue)
        {
            ImageEntry e = Entry(imageId);
            if (e == null) return _stat;
            Pix p = Pixels.Read(e.Bitmap);
            alpha = Fresh(alpha); red = Fresh(red); green = Fresh(green); blue = Fresh(blue);
            for (int i = 0; i < p.D.Length; i += 4)
            {
                blue[p.D[i]]++; green[p.D[i + 1]]++; red[p.D[i + 2]]++; alpha[p.D[i + 3]]++;
            }
            return Fail(GdPictureStatus.OK);
        }

        /// <summary>Counts of each palette index of an 8-bit image, or of each grey level of any other.</summary>
        public GdPictureStatus HistogramGet8Bpp(int imageId, ref int[] histogram)
        {
            ImageEntry e = Entry(imageId);
            if (e == null) return _stat;
            histogram = Fresh(histogram);
            Bitmap b = e.Bitmap;
            if (b.PixelFormat == PixelFormat.Format8bppIndexed)
            {
                BitmapData bd = b.LockBits(new Rectangle(0, 0, b.Width, b.Height), ImageLockMode.ReadOnly, PixelFormat.Format8bppIndexed);
                try
                {
                    byte[] row = new byte[Math.Abs(bd.Stride)];
                    for (int y = 0; y < b.Height; y++)
                    {
                        Marshal.Copy(IntPtr.Add(bd.Scan0, y * bd.Stride), row, 0, row.Length);
                        for (int x = 0; x < b.Width; x++) histogram[row[x]]++;
                    }
                }
                finally { b.UnlockBits(bd); }
            }
            else
            {
                foreach (byte v in Pixels.Read(b).Gray()) histogram[v]++;
            }
            return Fail(GdPictureStatus.OK);
        }

        private static int[] Fresh(int[] a)
        {
            if (a == null || a.Length < 256) return new int[256];
            Array.Clear(a, 0, a.Length);
            return a;
        }

        /// <summary>Reduces the image to the 216 colours of a 6x6x6 cube (levels 0, 51 ... 255), 8 bits a pixel.</summary>
        public GdPictureStatus ConvertTo8Bpp216(int imageId)
        {
            ImageEntry e = Entry(imageId);
            if (e == null) return _stat;
            try
            {
                Pix p = Pixels.Read(e.Bitmap);
                Bitmap b = new Bitmap(p.W, p.H, PixelFormat.Format8bppIndexed);
                ColorPalette pal = b.Palette;
                for (int i = 0; i < 256; i++)
                    pal.Entries[i] = i < 216 ? Color.FromArgb(255, i / 36 * 51, i / 6 % 6 * 51, i % 6 * 51) : Color.Black;
                b.Palette = pal;
                BitmapData bd = b.LockBits(new Rectangle(0, 0, p.W, p.H), ImageLockMode.WriteOnly, PixelFormat.Format8bppIndexed);
                try
                {
                    byte[] row = new byte[Math.Abs(bd.Stride)];
                    for (int y = 0; y < p.H; y++)
                    {
                        for (int x = 0, o = y * p.W * 4; x < p.W; x++, o += 4)
                        {
                            int r = (p.D[o + 2] + 25) / 51, g = (p.D[o + 1] + 25) / 51, bl = (p.D[o] + 25) / 51;
                            row[x] = (byte)(r * 36 + g * 6 + bl);
                        }
                        Marshal.Copy(row, 0, IntPtr.Add(bd.Scan0, y * bd.Stride), row.Length);
                    }
                }
                finally { b.UnlockBits(bd); }
                b.SetResolution(p.DpiX, p.DpiY);
                e.Bitmap = b;
                return Fail(GdPictureStatus.OK);
            }
            catch (Exception ex)
            {
                return Fail(ex);
            }
        }

        /// <summary>
        /// A new grey image of the black (K) channel of the image in CMYK, printed as ink on paper:
        /// the more black, the darker the pixel.
        /// </summary>
        public int GetColorChannelFlagsK(int imageId)
        {
            ImageEntry e = Entry(imageId);
            if (e == null) return 0;
            try
            {
                Pix p = Pixels.Read(e.Bitmap);
                byte[] g = new byte[p.W * p.H];
                for (int i = 0, j = 0; i < g.Length; i++, j += 4)
                    g[i] = Math.Max(p.D[j], Math.Max(p.D[j + 1], p.D[j + 2]));
                return ImageStore.Add(Pixels.Write(Pix.FromGray(g, p.W, p.H, p.DpiX, p.DpiY), PixKind.Gray8));
            }
            catch (Exception ex)
            {
                Fail(ex);
                return 0;
            }
        }

        #endregion

        #region region of interest

        public void SetROI(int left, int top, int width, int height)
        {
            _roi = new Rectangle(left, top, width, height);
            _stat = GdPictureStatus.OK;
        }

        public void ResetROI()
        {
            _roi = Rectangle.Empty;
            _stat = GdPictureStatus.OK;
        }

        #endregion
    }

    /// <summary>Paths as the Windows code writes them, made usable on this machine.</summary>
    internal static class PathHelper
    {
        public static string Resolve(string path)
        {
            if (string.IsNullOrEmpty(path)) return path;
            if (File.Exists(path) || Directory.Exists(path)) return path;
            if (Path.DirectorySeparatorChar == '/' && path.IndexOf('\\') >= 0)
            {
                string p = path.Replace('\\', '/');
                if (File.Exists(p) || Directory.Exists(p)) return p;
            }
            return path;
        }

        public static string ForWrite(string path)
        {
            if (string.IsNullOrEmpty(path)) throw new ArgumentException("path");
            if (Path.DirectorySeparatorChar == '/' && path.IndexOf('\\') >= 0)
            {
                string p = path.Replace('\\', '/');
                string dir = Path.GetDirectoryName(p);
                if (string.IsNullOrEmpty(dir) || Directory.Exists(dir)) return p;
            }
            return path;
        }
    }
}
