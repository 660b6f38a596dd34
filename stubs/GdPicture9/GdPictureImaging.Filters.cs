// Stand-in for the image filters of GdPictureImaging (GdPicture.NET 9 imaging SDK): contrast,
// brightness, stretch, equalize, sharpen, black-and-white and 1-bit conversions, dilation,
// deskew and border detection, each done on the pixels (ImageStore.cs). Written from the
// project's calls: the levels are grey levels (-255..255) for contrast and brightness, a
// grey level (0..255) for ConvertTo1Bpp, a sensitivity 0..100 for the adaptive threshold and
// Sauvola's k for ConvertTo1BppSauvola.
using System;
using System.Drawing;

namespace GdPicture9
{
    public partial class GdPictureImaging
    {
        #region tone

        public GdPictureStatus SetContrast(int imageId, int contrast)
        {
            double c = Math.Max(-254, Math.Min(254, contrast));
            double f = 259.0 * (c + 255) / (255.0 * (259 - c));
            byte[] map = new byte[256];
            for (int i = 0; i < 256; i++) map[i] = Clamp(f * (i - 128) + 128);
            return Apply(imageId, p => MapChannels(p, map));
        }

        public GdPictureStatus SetBrightness(int imageId, int brightness)
        {
            int b = Math.Max(-255, Math.Min(255, brightness));
            byte[] map = new byte[256];
            for (int i = 0; i < 256; i++) map[i] = Clamp(i + b);
            return Apply(imageId, p => MapChannels(p, map));
        }

        /// <summary>Stretches each channel so that its darkest and lightest 0.5 % reach 0 and 255.</summary>
        public GdPictureStatus FxStretchContrast(int imageId)
        {
            return Apply(imageId, p =>
            {
                for (int ch = 0; ch < 3; ch++)
                {
                    long[] h = new long[256];
                    for (int i = ch; i < p.D.Length; i += 4) h[p.D[i]]++;
                    long n = (long)p.W * p.H, cut = n / 200, acc = 0;
                    int lo = 0, hi = 255;
                    for (int v = 0; v < 256; v++) { acc += h[v]; if (acc > cut) { lo = v; break; } }
                    acc = 0;
                    for (int v = 255; v >= 0; v--) { acc += h[v]; if (acc > cut) { hi = v; break; } }
                    if (hi <= lo) continue;
                    byte[] map = new byte[256];
                    for (int v = 0; v < 256; v++) map[v] = Clamp((v - lo) * 255.0 / (hi - lo));
                    for (int i = ch; i < p.D.Length; i += 4) p.D[i] = map[p.D[i]];
                }
                return p;
            });
        }

        /// <summary>Histogram equalization of the intensity, keeping each pixel's hue.</summary>
        public GdPictureStatus FxEqualizeIntensity(int imageId)
        {
            return Apply(imageId, p =>
            {
                byte[] g = p.Gray();
                long[] h = new long[256];
                foreach (byte v in g) h[v]++;
                long acc = 0, n = g.Length, first = 0;
                for (int v = 0; v < 256; v++) if (h[v] > 0) { first = h[v]; break; }
                double[] map = new double[256];
                for (int v = 0; v < 256; v++)
                {
                    acc += h[v];
                    map[v] = n == first ? v : Math.Max(0, (acc - first) * 255.0 / (n - first));
                }
                for (int i = 0, j = 0; i < g.Length; i++, j += 4)
                {
                    int l = g[i];
                    if (l == 0) { p.D[j] = p.D[j + 1] = p.D[j + 2] = Clamp(map[0]); continue; }
                    double k = map[l] / l;
                    p.D[j] = Clamp(p.D[j] * k); p.D[j + 1] = Clamp(p.D[j + 1] * k); p.D[j + 2] = Clamp(p.D[j + 2] * k);
                }
                return p;
            });
        }

        public GdPictureStatus FxSharpen(int imageId)
        {
            return Apply(imageId, p => Convolve(p, new[] { 0, -1, 0, -1, 5, -1, 0, -1, 0 }));
        }

        public GdPictureStatus FxSharpenMore(int imageId)
        {
            return Apply(imageId, p => Convolve(p, new[] { -1, -1, -1, -1, 9, -1, -1, -1, -1 }));
        }

        private static Pix MapChannels(Pix p, byte[] map)
        {
            for (int i = 0; i < p.D.Length; i += 4)
            {
                p.D[i] = map[p.D[i]]; p.D[i + 1] = map[p.D[i + 1]]; p.D[i + 2] = map[p.D[i + 2]];
            }
            return p;
        }

        private static Pix Convolve(Pix p, int[] k)
        {
            Pix r = new Pix(p.W, p.H) { DpiX = p.DpiX, DpiY = p.DpiY };
            for (int y = 0; y < p.H; y++)
                for (int x = 0; x < p.W; x++)
                {
                    int o = (y * p.W + x) * 4;
                    for (int ch = 0; ch < 3; ch++)
                    {
                        int s = 0, ki = 0;
                        for (int dy = -1; dy <= 1; dy++)
                        {
                            int yy = Math.Max(0, Math.Min(p.H - 1, y + dy));
                            for (int dx = -1; dx <= 1; dx++, ki++)
                            {
                                int xx = Math.Max(0, Math.Min(p.W - 1, x + dx));
                                s += k[ki] * p.D[(yy * p.W + xx) * 4 + ch];
                            }
                        }
                        r.D[o + ch] = Clamp(s);
                    }
                    r.D[o + 3] = p.D[o + 3];
                }
            return r;
        }

        internal static byte Clamp(double v)
        {
            return v <= 0 ? (byte)0 : v >= 255 ? (byte)255 : (byte)(v + 0.5);
        }

        #endregion

        #region black and white

        /// <summary>Makes every pixel black or white; the image keeps its bit depth.</summary>
        public GdPictureStatus FxBlackNWhite(int imageId, BitonalReduction mode = BitonalReduction.BitonalReductionAutomatic)
        {
            return Apply(imageId, p => Binarize(p, mode));
        }

        /// <summary>1 bit per pixel: grey levels below the threshold become black.</summary>
        public GdPictureStatus ConvertTo1Bpp(int imageId, int threshold = 128)
        {
            return Apply(imageId, p =>
            {
                byte[] g = p.Gray();
                for (int i = 0; i < g.Length; i++) g[i] = g[i] < threshold ? (byte)0 : (byte)255;
                return Pix.FromGray(g, p.W, p.H, p.DpiX, p.DpiY);
            }, PixKind.Bitonal1);
        }

        /// <summary>
        /// 1 bit per pixel by an adaptive threshold: a pixel is black when it is darker than the
        /// mean of its neighbourhood (an eighth of an inch) by more than the sensitivity allows
        /// (sensitivity 0..100: the higher, the fewer black pixels).
        /// </summary>
        public GdPictureStatus ConvertTo1BppAT(int imageId, int sensitivity = 10)
        {
            return Apply(imageId, p =>
            {
                byte[] g = p.Gray();
                int win = Window(p, 8);
                double offset = 2 + Math.Max(0, Math.Min(100, sensitivity)) / 5.0;
                long[] sum; double[] sq;
                Pixels.Integrals(g, p.W, p.H, out sum, out sq);
                byte[] o = new byte[g.Length];
                for (int y = 0; y < p.H; y++)
                    for (int x = 0; x < p.W; x++)
                    {
                        double m, s;
                        Stats(sum, sq, p.W, p.H, x, y, win, out m, out s);
                        o[y * p.W + x] = g[y * p.W + x] < m - offset ? (byte)0 : (byte)255;
                    }
                return Pix.FromGray(o, p.W, p.H, p.DpiX, p.DpiY);
            }, PixKind.Bitonal1);
        }

        /// <summary>1 bit per pixel by Sauvola's threshold: mean × (1 + k × (deviation / 128 − 1)).</summary>
        public GdPictureStatus ConvertTo1BppSauvola(int imageId, float k = 0.3f)
        {
            return Apply(imageId, p => Sauvola(p, k), PixKind.Bitonal1);
        }

        /// <summary>Grows the black parts by one pixel towards their four neighbours (bitonal result).</summary>
        public GdPictureStatus FxBitonalDilate4(int imageId)
        {
            return Apply(imageId, p =>
            {
                byte[] g = p.Gray();
                byte[] o = new byte[g.Length];
                for (int y = 0; y < p.H; y++)
                    for (int x = 0; x < p.W; x++)
                    {
                        int i = y * p.W + x;
                        bool black = g[i] < 128
                                     || (x > 0 && g[i - 1] < 128) || (x < p.W - 1 && g[i + 1] < 128)
                                     || (y > 0 && g[i - p.W] < 128) || (y < p.H - 1 && g[i + p.W] < 128);
                        o[i] = black ? (byte)0 : (byte)255;
                    }
                return Pix.FromGray(o, p.W, p.H, p.DpiX, p.DpiY);
            }, PixKind.Bitonal1);
        }

        private static int Window(Pix p, int fractionOfInch)
        {
            int w = (int)(Math.Max(p.DpiX, 96) / fractionOfInch);
            w = Math.Max(15, w);
            return w | 1;
        }

        private static void Stats(long[] sum, double[] sq, int w, int h, int x, int y, int win, out double mean, out double dev)
        {
            int r = win / 2;
            int x0 = Math.Max(0, x - r), y0 = Math.Max(0, y - r), x1 = Math.Min(w, x + r + 1), y1 = Math.Min(h, y + r + 1);
            int W = w + 1;
            double n = (x1 - x0) * (y1 - y0);
            double s = sum[y1 * W + x1] - sum[y0 * W + x1] - sum[y1 * W + x0] + sum[y0 * W + x0];
            double q = sq[y1 * W + x1] - sq[y0 * W + x1] - sq[y1 * W + x0] + sq[y0 * W + x0];
            mean = s / n;
            dev = Math.Sqrt(Math.Max(0, q / n - mean * mean));
        }

        internal static Pix Sauvola(Pix p, double k)
        {
            byte[] g = p.Gray();
            int win = Window(p, 10);
            long[] sum; double[] sq;
            Pixels.Integrals(g, p.W, p.H, out sum, out sq);
            byte[] o = new byte[g.Length];
            for (int y = 0; y < p.H; y++)
                for (int x = 0; x < p.W; x++)
                {
                    double m, s;
                    Stats(sum, sq, p.W, p.H, x, y, win, out m, out s);
                    double t = m * (1 + k * (s / 128.0 - 1));
                    o[y * p.W + x] = g[y * p.W + x] <= t ? (byte)0 : (byte)255;
                }
            return Pix.FromGray(o, p.W, p.H, p.DpiX, p.DpiY);
        }

        private static Pix Binarize(Pix p, BitonalReduction mode)
        {
            byte[] g = p.Gray();
            switch (mode)
            {
                case BitonalReduction.BitonalReductionFine:
                    return Sauvola(p, 0.2);
                case BitonalReduction.Highest:
                    return Sauvola(p, 0.1);
                case BitonalReduction.BitonalReductionNormal:
                    for (int i = 0; i < g.Length; i++) g[i] = g[i] < 128 ? (byte)0 : (byte)255;
                    break;
                case BitonalReduction.HardBorders:
                    {
                        Pix sharp = Convolve(p, new[] { -1, -1, -1, -1, 9, -1, -1, -1, -1 });
                        g = sharp.Gray();
                        int t = Pixels.Otsu(g);
                        for (int i = 0; i < g.Length; i++) g[i] = g[i] < t ? (byte)0 : (byte)255;
                        break;
                    }
                case BitonalReduction.BitonalReductionFloydSteinberg:
                    {
                        double[] e = new double[g.Length];
                        for (int i = 0; i < g.Length; i++) e[i] = g[i];
                        for (int y = 0; y < p.H; y++)
                            for (int x = 0; x < p.W; x++)
                            {
                                int i = y * p.W + x;
                                double v = e[i], nv = v < 128 ? 0 : 255, err = v - nv;
                                g[i] = (byte)nv;
                                if (x + 1 < p.W) e[i + 1] += err * 7 / 16;
                                if (y + 1 < p.H)
                                {
                                    if (x > 0) e[i + p.W - 1] += err * 3 / 16;
                                    e[i + p.W] += err * 5 / 16;
                                    if (x + 1 < p.W) e[i + p.W + 1] += err / 16;
                                }
                            }
                        break;
                    }
                case BitonalReduction.reductionHalfTone:
                    {
                        int[] bayer = { 0, 8, 2, 10, 12, 4, 14, 6, 3, 11, 1, 9, 15, 7, 13, 5 };
                        for (int y = 0; y < p.H; y++)
                            for (int x = 0; x < p.W; x++)
                            {
                                int i = y * p.W + x;
                                int t = (bayer[(y & 3) * 4 + (x & 3)] * 16) + 8;
                                g[i] = g[i] < t ? (byte)0 : (byte)255;
                            }
                        break;
                    }
                default:
                    {
                        int t = Pixels.Otsu(g);
                        for (int i = 0; i < g.Length; i++) g[i] = g[i] < t ? (byte)0 : (byte)255;
                        break;
                    }
            }
            return Pix.FromGray(g, p.W, p.H, p.DpiX, p.DpiY);
        }

        #endregion

        #region deskew

        /// <summary>Straightens the image by the skew angle of its text lines (up to 15 degrees), filling with the border colour.</summary>
        public GdPictureStatus AutoDeskew(int imageId)
        {
            return Deskew(imageId, 15, null, 0.05f);
        }

        /// <summary>
        /// Straightens the image by the skew angle of its text lines, searched up to maxAngle
        /// degrees to the angleStep, filling the uncovered corners with backColor. With
        /// precise the angle is refined to a tenth of the step.
        /// </summary>
        public GdPictureStatus AutoDeskew(int imageId, double maxAngle, Color backColor, float angleStep, bool precise)
        {
            float step = angleStep > 0 ? angleStep : 0.25f;
            return Deskew(imageId, maxAngle, backColor, precise ? step / 10 : step);
        }

        private GdPictureStatus Deskew(int imageId, double maxAngle, Color? fill, float finalStep)
        {
            ImageEntry e = Entry(imageId);
            if (e == null) return _stat;
            PixKind kind = Pixels.KindOf(e.Bitmap);
            return Apply(imageId, p =>
            {
                double angle = SkewAngle(p, Math.Max(0.5, Math.Min(45, maxAngle)), Math.Max(0.01, finalStep));
                if (Math.Abs(angle) < 0.1) return p;
                Pix r = RotateArbitrary(p, angle, fill ?? BorderColor(p));
                if (kind == PixKind.Bitonal1)
                {
                    byte[] g = r.Gray();
                    for (int i = 0; i < g.Length; i++) g[i] = g[i] < 128 ? (byte)0 : (byte)255;
                    r = Pix.FromGray(g, r.W, r.H, r.DpiX, r.DpiY);
                }
                return r;
            });
        }

        /// <summary>
        /// Angle (degrees) of the text lines: the one whose projection of the dark pixels has the
        /// sharpest rows, searched coarse to fine on a reduced copy.
        /// </summary>
        internal static double SkewAngle(Pix p, double maxAngle, double finalStep)
        {
            double scale = Math.Min(1.0, 1000.0 / Math.Max(p.W, p.H));
            int w = Math.Max(1, (int)(p.W * scale)), h = Math.Max(1, (int)(p.H * scale));
            byte[] g = new byte[w * h];
            for (int y = 0; y < h; y++)
                for (int x = 0; x < w; x++)
                    g[y * w + x] = p.Lum(Math.Min(p.W - 1, (int)(x / scale)), Math.Min(p.H - 1, (int)(y / scale)));
            int t = Pixels.Otsu(g);
            var xs = new System.Collections.Generic.List<int>();
            var ys = new System.Collections.Generic.List<int>();
            // Only dark pixels that start a dark run (their left neighbour is light): this keeps
            // text edges and drops large dark areas.
            for (int y = 0; y < h; y++)
                for (int x = 1; x < w; x++)
                    if (g[y * w + x] < t && g[y * w + x - 1] >= t) { xs.Add(x); ys.Add(y); }
            if (xs.Count < 50) return 0;
            Func<double, double> score = a =>
            {
                double rad = a * Math.PI / 180, s = Math.Sin(rad), c = Math.Cos(rad);
                int off = w + h;
                int[] rows = new int[2 * (w + h) + 2];
                for (int i = 0; i < xs.Count; i++)
                    rows[(int)Math.Round(ys[i] * c - xs[i] * s) + off]++;
                double v = 0;
                foreach (int r in rows) v += (double)r * r;
                return v;
            };
            double best = 0, bestScore = score(0);
            for (double a = -maxAngle; a <= maxAngle + 1e-9; a += 0.5)
            {
                double sc = score(a);
                if (sc > bestScore) { bestScore = sc; best = a; }
            }
            double center = best;
            for (double a = center - 0.5; a <= center + 0.5 + 1e-9; a += finalStep)
            {
                double sc = score(a);
                if (sc > bestScore) { bestScore = sc; best = a; }
            }
            return best;
        }

        /// <summary>Rotates by the angle (degrees) around the centre, same size, bilinear, filling with the colour.</summary>
        internal static Pix RotateArbitrary(Pix p, double angle, Color fill)
        {
            double rad = angle * Math.PI / 180, s = Math.Sin(rad), c = Math.Cos(rad);
            double cx = (p.W - 1) / 2.0, cy = (p.H - 1) / 2.0;
            Pix r = new Pix(p.W, p.H) { DpiX = p.DpiX, DpiY = p.DpiY };
            for (int y = 0; y < p.H; y++)
                for (int x = 0; x < p.W; x++)
                {
                    double dx = x - cx, dy = y - cy;
                    double sx = cx + dx * c - dy * s, sy = cy + dx * s + dy * c;
                    int o = (y * p.W + x) * 4;
                    int x0 = (int)Math.Floor(sx), y0 = (int)Math.Floor(sy);
                    if (x0 < 0 || y0 < 0 || x0 >= p.W - 1 || y0 >= p.H - 1)
                    {
                        r.D[o] = fill.B; r.D[o + 1] = fill.G; r.D[o + 2] = fill.R; r.D[o + 3] = 255;
                        continue;
                    }
                    double fx = sx - x0, fy = sy - y0;
                    int i00 = (y0 * p.W + x0) * 4, i10 = i00 + 4, i01 = i00 + p.W * 4, i11 = i01 + 4;
                    for (int ch = 0; ch < 4; ch++)
                    {
                        double v = p.D[i00 + ch] * (1 - fx) * (1 - fy) + p.D[i10 + ch] * fx * (1 - fy)
                                   + p.D[i01 + ch] * (1 - fx) * fy + p.D[i11 + ch] * fx * fy;
                        r.D[o + ch] = Clamp(v);
                    }
                }
            return r;
        }

        /// <summary>Median colour of the outermost pixels.</summary>
        private static Color BorderColor(Pix p)
        {
            var l = new System.Collections.Generic.List<int>();
            for (int x = 0; x < p.W; x++) { l.Add((x) * 4); l.Add(((p.H - 1) * p.W + x) * 4); }
            for (int y = 0; y < p.H; y++) { l.Add((y * p.W) * 4); l.Add((y * p.W + p.W - 1) * 4); }
            l.Sort((a, b) => (p.D[a] + p.D[a + 1] + p.D[a + 2]).CompareTo(p.D[b] + p.D[b + 1] + p.D[b + 2]));
            int m = l[l.Count / 2];
            return Color.FromArgb(255, p.D[m + 2], p.D[m + 1], p.D[m]);
        }

        #endregion

        #region borders

        /// <summary>Crops the near-white rows and columns at the edges (a line is border when confidence % of it is white).</summary>
        public GdPictureStatus CropWhiteBorders(int imageId, int confidence = 90)
        {
            return CropByBorder(imageId, confidence, l => l >= 190);
        }

        /// <summary>Crops the near-black rows and columns at the edges (a line is border when confidence % of it is black).</summary>
        public GdPictureStatus CropBlackBorders(int imageId, int confidence = 90)
        {
            return CropByBorder(imageId, confidence, l => l <= 64);
        }

        /// <summary>
        /// Finds, without cropping, the area inside the borders: the border colour is the one at
        /// the reference corner, and a line is border while confidence % of it is near that colour.
        /// </summary>
        public GdPictureStatus CropBorders(int imageId, int confidence, ReferencePoint referencePoint,
                                           ref int left, ref int top, ref int width, ref int height)
        {
            ImageEntry e = Entry(imageId);
            if (e == null) return _stat;
            try
            {
                Pix p = Pixels.Read(e.Bitmap);
                int cx = referencePoint == ReferencePoint.ReferencePointTopRight || referencePoint == ReferencePoint.ReferencePointBottomRight ? p.W - 1 : 0;
                int cy = referencePoint == ReferencePoint.ReferencePointBottomLeft || referencePoint == ReferencePoint.ReferencePointBottomRight ? p.H - 1 : 0;
                int reference = p.Lum(cx, cy);
                Rectangle r = Inside(p, confidence, l => Math.Abs(l - reference) <= 40);
                left = r.X; top = r.Y; width = r.Width; height = r.Height;
                return Fail(r.Width > 0 && r.Height > 0 ? GdPictureStatus.OK : GdPictureStatus.GenericError);
            }
            catch (Exception ex)
            {
                return Fail(ex);
            }
        }

        private GdPictureStatus CropByBorder(int imageId, int confidence, Func<int, bool> isBorder)
        {
            ImageEntry e = Entry(imageId);
            if (e == null) return _stat;
            Pix p = Pixels.Read(e.Bitmap);
            Rectangle r = Inside(p, confidence, isBorder);
            if (r.Width <= 0 || r.Height <= 0) return Fail(GdPictureStatus.GenericError);
            if (r.Width == p.W && r.Height == p.H) return Fail(GdPictureStatus.OK);
            return Crop(imageId, r.X, r.Y, r.Width, r.Height);
        }

        private static Rectangle Inside(Pix p, int confidence, Func<int, bool> isBorder)
        {
            double need = Math.Max(1, Math.Min(100, confidence)) / 100.0;
            Func<int, bool> rowBorder = y =>
            {
                int n = 0;
                for (int x = 0; x < p.W; x++) if (isBorder(p.Lum(x, y))) n++;
                return n >= need * p.W;
            };
            Func<int, int, int, bool> colBorder = (x, y0, y1) =>
            {
                int n = 0;
                for (int y = y0; y < y1; y++) if (isBorder(p.Lum(x, y))) n++;
                return n >= need * (y1 - y0);
            };
            int top = 0, bottom = p.H;
            while (top < bottom && rowBorder(top)) top++;
            while (bottom > top && rowBorder(bottom - 1)) bottom--;
            if (bottom <= top) return Rectangle.Empty;
            int left = 0, right = p.W;
            while (left < right && colBorder(left, top, bottom)) left++;
            while (right > left && colBorder(right - 1, top, bottom)) right--;
            return new Rectangle(left, top, right - left, bottom - top);
        }

        #endregion
    }
}
