// Stand-in for the image handle table of the GdPicture.NET 9 imaging SDK: every image lives under
// an integer handle (never 0) shared by all GdPictureImaging instances of the process, so a
// handle made by one instance can be used by another and by GdViewer, as the callers do.
// Each image is one System.Drawing bitmap per page (libgdiplus under Mono).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Runtime.InteropServices;

namespace GdPicture9
{
    internal sealed class ImageEntry
    {
        public readonly List<Bitmap> Pages = new List<Bitmap>();
        public int CurrentPage;
        public TiffCompression Compression = TiffCompression.TiffCompressionAUTO;
        public string SourcePath;

        public Bitmap Bitmap
        {
            get { return Pages[CurrentPage]; }
            set
            {
                Bitmap old = Pages[CurrentPage];
                Pages[CurrentPage] = value;
                if (!ReferenceEquals(old, value)) old.Dispose();
            }
        }

        public void Dispose()
        {
            foreach (Bitmap b in Pages) b.Dispose();
            Pages.Clear();
        }
    }

    internal static class ImageStore
    {
        private static readonly Dictionary<int, ImageEntry> Images = new Dictionary<int, ImageEntry>();
        private static int _lastId;

        public static int Add(ImageEntry entry)
        {
            lock (Images)
            {
                _lastId++;
                Images[_lastId] = entry;
                return _lastId;
            }
        }

        public static int Add(Bitmap bmp)
        {
            ImageEntry e = new ImageEntry();
            e.Pages.Add(bmp);
            return Add(e);
        }

        public static ImageEntry Get(int id)
        {
            lock (Images)
            {
                ImageEntry e;
                return Images.TryGetValue(id, out e) ? e : null;
            }
        }

        public static bool Release(int id)
        {
            ImageEntry e;
            lock (Images)
            {
                if (!Images.TryGetValue(id, out e)) return false;
                Images.Remove(id);
            }
            e.Dispose();
            return true;
        }

        /// <summary>Reads every page of an image file or stream into separate bitmaps.</summary>
        public static ImageEntry Load(Stream source)
        {
            MemoryStream ms = new MemoryStream();
            source.CopyTo(ms);
            ms.Position = 0;
            ImageEntry entry = new ImageEntry();
            using (Image img = Image.FromStream(ms, false, true))
            {
                int frames = 1;
                try
                {
                    if (img.RawFormat.Guid == ImageFormat.Tiff.Guid)
                        frames = img.GetFrameCount(FrameDimension.Page);
                }
                catch (Exception) { frames = 1; }
                for (int i = 0; i < frames; i++)
                {
                    if (frames > 1) img.SelectActiveFrame(FrameDimension.Page, i);
                    entry.Pages.Add(Pixels.Copy((Bitmap)img));
                }
                if (img.RawFormat.Guid == ImageFormat.Tiff.Guid)
                    entry.Compression = ReadTiffCompression(img);
            }
            return entry;
        }

        private static TiffCompression ReadTiffCompression(Image img)
        {
            try
            {
                foreach (PropertyItem p in img.PropertyItems)
                {
                    if (p.Id != 0x0103 || p.Value == null || p.Value.Length < 2) continue;
                    int v = p.Value[0] | (p.Value[1] << 8);
                    switch (v)
                    {
                        case 1: return TiffCompression.TiffCompressionNONE;
                        case 2:
                        case 3: return TiffCompression.TiffCompressionCCITT3;
                        case 4: return TiffCompression.TiffCompressionCCITT4;
                        case 5: return TiffCompression.TiffCompressionLZW;
                        case 6:
                        case 7: return TiffCompression.TiffCompressionJPEG;
                        case 32773: return TiffCompression.TiffCompressionRLE;
                    }
                }
            }
            catch (Exception) { }
            return TiffCompression.TiffCompressionAUTO;
        }
    }

    /// <summary>
    /// A bitmap's pixels as 4 bytes per pixel (blue, green, red, alpha), rows packed. All the
    /// imaging operations work on this and write back a bitmap of the kind the result needs.
    /// </summary>
    internal sealed class Pix
    {
        public int W, H;
        public byte[] D;
        public float DpiX = 96, DpiY = 96;

        public Pix(int w, int h)
        {
            W = w; H = h; D = new byte[w * h * 4];
        }

        public byte Lum(int x, int y)
        {
            int i = (y * W + x) * 4;
            return (byte)((D[i] * 29 + D[i + 1] * 150 + D[i + 2] * 77) >> 8);
        }

        public byte[] Gray()
        {
            byte[] g = new byte[W * H];
            for (int i = 0, j = 0; i < g.Length; i++, j += 4)
                g[i] = (byte)((D[j] * 29 + D[j + 1] * 150 + D[j + 2] * 77) >> 8);
            return g;
        }

        public static Pix FromGray(byte[] g, int w, int h, float dx, float dy)
        {
            Pix p = new Pix(w, h) { DpiX = dx, DpiY = dy };
            for (int i = 0, j = 0; i < g.Length; i++, j += 4)
            {
                p.D[j] = p.D[j + 1] = p.D[j + 2] = g[i];
                p.D[j + 3] = 255;
            }
            return p;
        }
    }

    /// <summary>What kind of bitmap an operation writes back.</summary>
    internal enum PixKind { Color24, Color32, Gray8, Bitonal1 }

    internal static class Pixels
    {
        public static bool IsIndexed(PixelFormat f)
        {
            return (f & PixelFormat.Indexed) != 0;
        }

        public static PixKind KindOf(Bitmap b)
        {
            switch (b.PixelFormat)
            {
                case PixelFormat.Format1bppIndexed: return PixKind.Bitonal1;
                case PixelFormat.Format8bppIndexed: return IsGrayPalette(b) ? PixKind.Gray8 : PixKind.Color24;
                case PixelFormat.Format16bppGrayScale: return PixKind.Gray8;
                case PixelFormat.Format32bppArgb:
                case PixelFormat.Format32bppPArgb: return PixKind.Color32;
                default: return PixKind.Color24;
            }
        }

        private static bool IsGrayPalette(Bitmap b)
        {
            try
            {
                foreach (Color c in b.Palette.Entries)
                    if (c.R != c.G || c.G != c.B) return false;
                return true;
            }
            catch (Exception) { return false; }
        }

        public static Pix Read(Bitmap b)
        {
            return Read(b, new Rectangle(0, 0, b.Width, b.Height));
        }

        /// <summary>Reads only the given area (already inside the bitmap).</summary>
        public static Pix Read(Bitmap b, Rectangle area)
        {
            int w = area.Width, h = area.Height, left = area.X;
            Pix p = new Pix(w, h) { DpiX = b.HorizontalResolution, DpiY = b.VerticalResolution };
            Rectangle r = new Rectangle(0, 0, b.Width, area.Bottom);
            if (b.PixelFormat == PixelFormat.Format1bppIndexed || b.PixelFormat == PixelFormat.Format8bppIndexed
                || b.PixelFormat == PixelFormat.Format4bppIndexed)
            {
                Color[] pal = b.Palette.Entries;
                int bpp = b.PixelFormat == PixelFormat.Format1bppIndexed ? 1 : b.PixelFormat == PixelFormat.Format4bppIndexed ? 4 : 8;
                BitmapData bd = b.LockBits(r, ImageLockMode.ReadOnly, b.PixelFormat);
                try
                {
                    byte[] row = new byte[Math.Abs(bd.Stride)];
                    for (int y = 0; y < h; y++)
                    {
                        Marshal.Copy(IntPtr.Add(bd.Scan0, (area.Y + y) * bd.Stride), row, 0, row.Length);
                        int o = y * w * 4;
                        for (int x = left; x < left + w; x++, o += 4)
                        {
                            int idx;
                            if (bpp == 8) idx = row[x];
                            else if (bpp == 4) idx = (row[x >> 1] >> ((x & 1) == 0 ? 4 : 0)) & 15;
                            else idx = (row[x >> 3] >> (7 - (x & 7))) & 1;
                            Color c = idx < pal.Length ? pal[idx] : (bpp == 1 ? (idx == 0 ? Color.Black : Color.White) : Color.FromArgb(idx, idx, idx));
                            p.D[o] = c.B; p.D[o + 1] = c.G; p.D[o + 2] = c.R; p.D[o + 3] = 255;
                        }
                    }
                }
                finally { b.UnlockBits(bd); }
                return p;
            }
            try
            {
                BitmapData bd = b.LockBits(r, ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb);
                try
                {
                    for (int y = 0; y < h; y++)
                        Marshal.Copy(IntPtr.Add(bd.Scan0, (area.Y + y) * bd.Stride + left * 4), p.D, y * w * 4, w * 4);
                }
                finally { b.UnlockBits(bd); }
            }
            catch (Exception)
            {
                using (Bitmap tmp = new Bitmap(w, h, PixelFormat.Format32bppArgb))
                {
                    using (Graphics g = Graphics.FromImage(tmp))
                        g.DrawImage(b, new Rectangle(0, 0, w, h), area, GraphicsUnit.Pixel);
                    BitmapData bd = tmp.LockBits(new Rectangle(0, 0, w, h), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb);
                    try
                    {
                        for (int y = 0; y < h; y++)
                            Marshal.Copy(IntPtr.Add(bd.Scan0, y * bd.Stride), p.D, y * w * 4, w * 4);
                    }
                    finally { tmp.UnlockBits(bd); }
                }
            }
            return p;
        }

        public static Bitmap Write(Pix p, PixKind kind)
        {
            int w = Math.Max(1, p.W), h = Math.Max(1, p.H);
            Bitmap b;
            Rectangle r = new Rectangle(0, 0, w, h);
            switch (kind)
            {
                case PixKind.Bitonal1:
                    {
                        b = new Bitmap(w, h, PixelFormat.Format1bppIndexed);
                        ColorPalette pal = b.Palette;
                        pal.Entries[0] = Color.FromArgb(255, 0, 0, 0);
                        pal.Entries[1] = Color.FromArgb(255, 255, 255, 255);
                        b.Palette = pal;
                        BitmapData bd = b.LockBits(r, ImageLockMode.WriteOnly, PixelFormat.Format1bppIndexed);
                        try
                        {
                            byte[] row = new byte[Math.Abs(bd.Stride)];
                            for (int y = 0; y < p.H; y++)
                            {
                                Array.Clear(row, 0, row.Length);
                                int o = y * p.W * 4;
                                for (int x = 0; x < p.W; x++, o += 4)
                                {
                                    int l = (p.D[o] * 29 + p.D[o + 1] * 150 + p.D[o + 2] * 77) >> 8;
                                    if (l >= 128) row[x >> 3] |= (byte)(0x80 >> (x & 7));
                                }
                                Marshal.Copy(row, 0, IntPtr.Add(bd.Scan0, y * bd.Stride), row.Length);
                            }
                        }
                        finally { b.UnlockBits(bd); }
                        break;
                    }
                case PixKind.Gray8:
                    {
                        b = new Bitmap(w, h, PixelFormat.Format8bppIndexed);
                        ColorPalette pal = b.Palette;
                        for (int i = 0; i < 256; i++) pal.Entries[i] = Color.FromArgb(255, i, i, i);
                        b.Palette = pal;
                        BitmapData bd = b.LockBits(r, ImageLockMode.WriteOnly, PixelFormat.Format8bppIndexed);
                        try
                        {
                            byte[] row = new byte[Math.Abs(bd.Stride)];
                            for (int y = 0; y < p.H; y++)
                            {
                                int o = y * p.W * 4;
                                for (int x = 0; x < p.W; x++, o += 4)
                                    row[x] = (byte)((p.D[o] * 29 + p.D[o + 1] * 150 + p.D[o + 2] * 77) >> 8);
                                Marshal.Copy(row, 0, IntPtr.Add(bd.Scan0, y * bd.Stride), row.Length);
                            }
                        }
                        finally { b.UnlockBits(bd); }
                        break;
                    }
                case PixKind.Color32:
                    {
                        b = new Bitmap(w, h, PixelFormat.Format32bppArgb);
                        BitmapData bd = b.LockBits(r, ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb);
                        try
                        {
                            for (int y = 0; y < p.H; y++)
                                Marshal.Copy(p.D, y * p.W * 4, IntPtr.Add(bd.Scan0, y * bd.Stride), p.W * 4);
                        }
                        finally { b.UnlockBits(bd); }
                        break;
                    }
                default:
                    {
                        b = new Bitmap(w, h, PixelFormat.Format24bppRgb);
                        BitmapData bd = b.LockBits(r, ImageLockMode.WriteOnly, PixelFormat.Format24bppRgb);
                        try
                        {
                            byte[] row = new byte[Math.Abs(bd.Stride)];
                            for (int y = 0; y < p.H; y++)
                            {
                                int o = y * p.W * 4;
                                for (int x = 0, k = 0; x < p.W; x++, o += 4, k += 3)
                                {
                                    row[k] = p.D[o]; row[k + 1] = p.D[o + 1]; row[k + 2] = p.D[o + 2];
                                }
                                Marshal.Copy(row, 0, IntPtr.Add(bd.Scan0, y * bd.Stride), row.Length);
                            }
                        }
                        finally { b.UnlockBits(bd); }
                        break;
                    }
            }
            b.SetResolution(p.DpiX > 0 ? p.DpiX : 96, p.DpiY > 0 ? p.DpiY : 96);
            return b;
        }

        /// <summary>A deep copy that keeps the pixel format (indexed formats keep their palette).</summary>
        public static Bitmap Copy(Bitmap src)
        {
            PixelFormat f = src.PixelFormat;
            if (f == PixelFormat.Format1bppIndexed || f == PixelFormat.Format8bppIndexed || f == PixelFormat.Format4bppIndexed
                || f == PixelFormat.Format24bppRgb || f == PixelFormat.Format32bppArgb || f == PixelFormat.Format32bppRgb)
            {
                try
                {
                    int w = src.Width, h = src.Height;
                    Bitmap dst = new Bitmap(w, h, f);
                    if (IsIndexed(f)) dst.Palette = src.Palette;
                    Rectangle r = new Rectangle(0, 0, w, h);
                    BitmapData s = src.LockBits(r, ImageLockMode.ReadOnly, f);
                    BitmapData d = dst.LockBits(r, ImageLockMode.WriteOnly, f);
                    try
                    {
                        int n = Math.Min(Math.Abs(s.Stride), Math.Abs(d.Stride));
                        byte[] row = new byte[n];
                        for (int y = 0; y < h; y++)
                        {
                            Marshal.Copy(IntPtr.Add(s.Scan0, y * s.Stride), row, 0, n);
                            Marshal.Copy(row, 0, IntPtr.Add(d.Scan0, y * d.Stride), n);
                        }
                    }
                    finally
                    {
                        src.UnlockBits(s);
                        dst.UnlockBits(d);
                    }
                    dst.SetResolution(src.HorizontalResolution, src.VerticalResolution);
                    return dst;
                }
                catch (Exception) { }
            }
            PixKind k = KindOf(src);
            return Write(Read(src), k == PixKind.Gray8 || k == PixKind.Bitonal1 ? k : (Image.IsAlphaPixelFormat(f) ? PixKind.Color32 : PixKind.Color24));
        }

        public static Pix Crop(Pix p, int left, int top, int width, int height)
        {
            Pix c = new Pix(width, height) { DpiX = p.DpiX, DpiY = p.DpiY };
            for (int y = 0; y < height; y++)
                Buffer.BlockCopy(p.D, ((top + y) * p.W + left) * 4, c.D, y * width * 4, width * 4);
            return c;
        }

        /// <summary>Otsu's threshold of a grey histogram.</summary>
        public static int Otsu(byte[] g)
        {
            long[] hist = new long[256];
            foreach (byte v in g) hist[v]++;
            long total = g.Length;
            double sum = 0;
            for (int i = 0; i < 256; i++) sum += i * (double)hist[i];
            double sumB = 0, best = -1; long wB = 0; int t = 128;
            for (int i = 0; i < 256; i++)
            {
                wB += hist[i];
                if (wB == 0) continue;
                long wF = total - wB;
                if (wF == 0) break;
                sumB += i * (double)hist[i];
                double mB = sumB / wB, mF = (sum - sumB) / wF;
                double between = (double)wB * wF * (mB - mF) * (mB - mF);
                if (between > best) { best = between; t = i; }
            }
            return t + 1;
        }

        /// <summary>Integral images of the grey values and of their squares.</summary>
        public static void Integrals(byte[] g, int w, int h, out long[] sum, out double[] sq)
        {
            sum = new long[(w + 1) * (h + 1)];
            sq = new double[(w + 1) * (h + 1)];
            for (int y = 0; y < h; y++)
            {
                long rs = 0; double rq = 0;
                for (int x = 0; x < w; x++)
                {
                    int v = g[y * w + x];
                    rs += v; rq += v * v;
                    sum[(y + 1) * (w + 1) + x + 1] = sum[y * (w + 1) + x + 1] + rs;
                    sq[(y + 1) * (w + 1) + x + 1] = sq[y * (w + 1) + x + 1] + rq;
                }
            }
        }
    }
}
