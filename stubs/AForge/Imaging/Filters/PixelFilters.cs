// Stand-in for AForge.Imaging.Filters Grayscale, Invert, Threshold, HistogramEqualization and
// BradleyLocalThresholding (AForge.NET library): per-pixel and local-threshold filters.
using System;
using System.Collections.Generic;
using System.Drawing.Imaging;

namespace AForge.Imaging.Filters
{
    /// <summary>Colour to 8 bpp gray: gray = R * RedCoefficient + G * GreenCoefficient + B * BlueCoefficient.</summary>
    public class Grayscale : BaseTransformationFilter
    {
        public static class CommonAlgorithms
        {
            public static readonly Grayscale BT709 = new Grayscale(0.2125, 0.7154, 0.0721);
        }

        public readonly double RedCoefficient;
        public readonly double GreenCoefficient;
        public readonly double BlueCoefficient;

        /// <summary>
        /// AForge's Grayscale also converts 48 bpp RGB and 64 bpp ARGB to 16 bpp grayscale. Those
        /// formats are absent here, so Apply throws UnsupportedImageFormatException for them.
        /// </summary>
        private readonly Dictionary<PixelFormat, PixelFormat> formats = new Dictionary<PixelFormat, PixelFormat>
        {
            { PixelFormat.Format24bppRgb, PixelFormat.Format8bppIndexed },
            { PixelFormat.Format32bppRgb, PixelFormat.Format8bppIndexed },
            { PixelFormat.Format32bppArgb, PixelFormat.Format8bppIndexed },
            { PixelFormat.Format32bppPArgb, PixelFormat.Format8bppIndexed },
        };

        public Grayscale(double cr, double cg, double cb)
        {
            RedCoefficient = cr;
            GreenCoefficient = cg;
            BlueCoefficient = cb;
        }

        public override Dictionary<PixelFormat, PixelFormat> FormatTranslations { get { return formats; } }

        protected override unsafe UnmanagedImage ProcessFilter(UnmanagedImage source)
        {
            int w = source.Width, h = source.Height, ps = source.PixelSize;
            var dst = UnmanagedImage.Create(w, h, PixelFormat.Format8bppIndexed);
            for (int y = 0; y < h; y++)
            {
                byte* s = Px.Row(source, y);
                byte* d = Px.Row(dst, y);
                for (int x = 0; x < w; x++, s += ps)
                    d[x] = (byte)(RedCoefficient * s[2] + GreenCoefficient * s[1] + BlueCoefficient * s[0]);
            }
            return dst;
        }
    }

    /// <summary>Each colour value v becomes 255 - v.</summary>
    public class Invert : BaseInPlaceFilter
    {
        private readonly Dictionary<PixelFormat, PixelFormat> formats = Same(AllFormats);
        public override Dictionary<PixelFormat, PixelFormat> FormatTranslations { get { return formats; } }

        protected override unsafe void ProcessFilter(UnmanagedImage image)
        {
            int ps = image.PixelSize, ch = Px.Channels(image);
            for (int y = 0; y < image.Height; y++)
            {
                byte* r = Px.Row(image, y);
                for (int x = 0; x < image.Width; x++, r += ps)
                    for (int c = 0; c < ch; c++) r[c] = (byte)(255 - r[c]);
            }
        }
    }

    /// <summary>8 bpp: values at or above ThresholdValue become 255, the others 0.</summary>
    public class Threshold : BaseInPlaceFilter
    {
        private readonly Dictionary<PixelFormat, PixelFormat> formats = Same(PixelFormat.Format8bppIndexed);

        public Threshold() : this(128) { }
        public Threshold(int threshold) { ThresholdValue = threshold; }

        public int ThresholdValue { get; set; }
        public override Dictionary<PixelFormat, PixelFormat> FormatTranslations { get { return formats; } }

        protected override unsafe void ProcessFilter(UnmanagedImage image)
        {
            for (int y = 0; y < image.Height; y++)
            {
                byte* r = Px.Row(image, y);
                for (int x = 0; x < image.Width; x++) r[x] = (byte)(r[x] >= ThresholdValue ? 255 : 0);
            }
        }
    }

    /// <summary>Spreads each colour channel's values over 0..255 by their cumulative histogram.</summary>
    public class HistogramEqualization : BaseInPlaceFilter
    {
        private readonly Dictionary<PixelFormat, PixelFormat> formats = Same(AllFormats);
        public override Dictionary<PixelFormat, PixelFormat> FormatTranslations { get { return formats; } }

        protected override void ProcessFilter(UnmanagedImage image)
        {
            for (int c = 0; c < Px.Channels(image); c++)
            {
                byte[] p = Px.Plane(image, c);
                var hist = new long[256];
                foreach (byte v in p) hist[v]++;
                long cum = 0, cdfMin = -1;
                var map = new byte[256];
                var cdf = new long[256];
                for (int i = 0; i < 256; i++)
                {
                    cum += hist[i];
                    cdf[i] = cum;
                    if (cdfMin < 0 && hist[i] > 0) cdfMin = cum;
                }
                long n = p.Length;
                for (int i = 0; i < 256; i++)
                    map[i] = n == cdfMin ? (byte)i : Px.Clamp(255.0 * (cdf[i] - cdfMin) / (n - cdfMin));
                for (int i = 0; i < p.Length; i++) p[i] = map[p[i]];
                Px.SetPlane(image, c, p);
            }
        }
    }

    /// <summary>8 bpp local threshold: a pixel becomes black when it is darker than the mean of
    /// the WindowSize square around it by more than PixelBrightnessDifferenceLimit (a fraction),
    /// else white.</summary>
    public class BradleyLocalThresholding : BaseInPlaceFilter
    {
        private readonly Dictionary<PixelFormat, PixelFormat> formats = Same(PixelFormat.Format8bppIndexed);
        private int windowSize = 41;

        public int WindowSize
        {
            get { return windowSize; }
            set { windowSize = System.Math.Max(3, value | 1); }
        }

        public float PixelBrightnessDifferenceLimit { get; set; } = 0.15f;

        public override Dictionary<PixelFormat, PixelFormat> FormatTranslations { get { return formats; } }

        protected override unsafe void ProcessFilter(UnmanagedImage image)
        {
            int w = image.Width, h = image.Height;
            var integral = new long[(w + 1) * (h + 1)];
            for (int y = 0; y < h; y++)
            {
                byte* r = Px.Row(image, y);
                long rowSum = 0;
                for (int x = 0; x < w; x++)
                {
                    rowSum += r[x];
                    integral[(y + 1) * (w + 1) + x + 1] = integral[y * (w + 1) + x + 1] + rowSum;
                }
            }
            int half = windowSize / 2;
            double factor = 1.0 - PixelBrightnessDifferenceLimit;
            for (int y = 0; y < h; y++)
            {
                int y1 = System.Math.Max(0, y - half), y2 = System.Math.Min(h - 1, y + half);
                byte* r = Px.Row(image, y);
                for (int x = 0; x < w; x++)
                {
                    int x1 = System.Math.Max(0, x - half), x2 = System.Math.Min(w - 1, x + half);
                    long sum = integral[(y2 + 1) * (w + 1) + x2 + 1] - integral[y1 * (w + 1) + x2 + 1]
                             - integral[(y2 + 1) * (w + 1) + x1] + integral[y1 * (w + 1) + x1];
                    double mean = (double)sum / ((x2 - x1 + 1) * (y2 - y1 + 1));
                    r[x] = (byte)(r[x] < mean * factor ? 0 : 255);
                }
            }
        }
    }
}
