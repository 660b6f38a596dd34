// Stand-in for AForge.Imaging.Filters ResizeNearestNeighbor, Crop and RotateBilinear (AForge.NET
// library): filters that make an image of another size.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;

namespace AForge.Imaging.Filters
{
    public class ResizeNearestNeighbor : BaseTransformationFilter
    {
        private readonly Dictionary<PixelFormat, PixelFormat> formats = BaseInPlaceFilter.Same(BaseInPlaceFilter.AllFormats);

        public ResizeNearestNeighbor(int newWidth, int newHeight)
        {
            NewWidth = newWidth;
            NewHeight = newHeight;
        }

        public int NewWidth { get; set; }
        public int NewHeight { get; set; }
        public override Dictionary<PixelFormat, PixelFormat> FormatTranslations { get { return formats; } }

        protected override unsafe UnmanagedImage ProcessFilter(UnmanagedImage source)
        {
            int w = source.Width, h = source.Height, ps = source.PixelSize;
            var dst = UnmanagedImage.Create(NewWidth, NewHeight, source.PixelFormat);
            double fx = (double)w / NewWidth, fy = (double)h / NewHeight;
            for (int y = 0; y < NewHeight; y++)
            {
                int sy = System.Math.Min(h - 1, (int)(y * fy));
                byte* s = Px.Row(source, sy);
                byte* d = Px.Row(dst, y);
                for (int x = 0; x < NewWidth; x++)
                {
                    int sx = System.Math.Min(w - 1, (int)(x * fx));
                    for (int c = 0; c < ps; c++) d[x * ps + c] = s[sx * ps + c];
                }
            }
            return dst;
        }
    }

    /// <summary>Copies the part of the image inside Rectangle (clipped to the image).</summary>
    public class Crop : BaseTransformationFilter
    {
        private readonly Dictionary<PixelFormat, PixelFormat> formats = BaseInPlaceFilter.Same(BaseInPlaceFilter.AllFormats);

        public Crop(Rectangle rect) { Rectangle = rect; }

        public Rectangle Rectangle { get; set; }
        public override Dictionary<PixelFormat, PixelFormat> FormatTranslations { get { return formats; } }

        protected override unsafe UnmanagedImage ProcessFilter(UnmanagedImage source)
        {
            Rectangle r = Rectangle.Intersect(Rectangle, new Rectangle(0, 0, source.Width, source.Height));
            if (r.Width <= 0 || r.Height <= 0)
                throw new ArgumentException("The crop rectangle does not overlap the image.");
            int ps = source.PixelSize;
            var dst = UnmanagedImage.Create(r.Width, r.Height, source.PixelFormat);
            for (int y = 0; y < r.Height; y++)
            {
                byte* s = Px.Row(source, r.Y + y) + r.X * ps;
                byte* d = Px.Row(dst, y);
                for (int i = 0; i < r.Width * ps; i++) d[i] = s[i];
            }
            return dst;
        }
    }

    /// <summary>Rotates the image about its centre by Angle degrees counter-clockwise as seen on
    /// screen, with bilinear interpolation. Unless KeepSize, the result grows to hold the whole
    /// rotated image; uncovered pixels take FillColor (black by default).</summary>
    public class RotateBilinear : BaseTransformationFilter
    {
        private readonly Dictionary<PixelFormat, PixelFormat> formats = BaseInPlaceFilter.Same(BaseInPlaceFilter.AllFormats);

        public RotateBilinear(double angle) : this(angle, false) { }

        public RotateBilinear(double angle, bool keepSize)
        {
            Angle = angle;
            KeepSize = keepSize;
        }

        public double Angle { get; set; }
        public bool KeepSize { get; set; }
        public Color FillColor { get; set; } = Color.FromArgb(0, 0, 0);
        public override Dictionary<PixelFormat, PixelFormat> FormatTranslations { get { return formats; } }

        protected override unsafe UnmanagedImage ProcessFilter(UnmanagedImage source)
        {
            int w = source.Width, h = source.Height, ps = source.PixelSize;
            double rad = Angle * System.Math.PI / 180;
            double cos = System.Math.Cos(rad), sin = System.Math.Sin(rad);
            int nw = w, nh = h;
            if (!KeepSize)
            {
                nw = (int)(w * System.Math.Abs(cos) + h * System.Math.Abs(sin) + 0.5);
                nh = (int)(w * System.Math.Abs(sin) + h * System.Math.Abs(cos) + 0.5);
            }
            var dst = UnmanagedImage.Create(nw, nh, source.PixelFormat);

            var fill = new byte[ps];
            if (ps == 1) fill[0] = (byte)(0.2125 * FillColor.R + 0.7154 * FillColor.G + 0.0721 * FillColor.B);
            else
            {
                fill[0] = FillColor.B; fill[1] = FillColor.G; fill[2] = FillColor.R;
                if (ps == 4) fill[3] = FillColor.A;
            }

            double cx = (w - 1) / 2.0, cy = (h - 1) / 2.0;
            double ncx = (nw - 1) / 2.0, ncy = (nh - 1) / 2.0;
            byte* sb = (byte*)source.ImageData.ToPointer();
            int sStride = source.Stride;
            for (int y = 0; y < nh; y++)
            {
                byte* d = Px.Row(dst, y);
                double dy = y - ncy;
                for (int x = 0; x < nw; x++, d += ps)
                {
                    double dx = x - ncx;
                    // inverse of the on-screen counter-clockwise turn (y grows downwards)
                    double sx = dx * cos - dy * sin + cx;
                    double sy = dx * sin + dy * cos + cy;
                    if (sx < -0.5 || sy < -0.5 || sx > w - 0.5 || sy > h - 0.5)
                    {
                        for (int c = 0; c < ps; c++) d[c] = fill[c];
                        continue;
                    }
                    double fx = System.Math.Max(0, System.Math.Min(w - 1, sx));
                    double fy = System.Math.Max(0, System.Math.Min(h - 1, sy));
                    int x0 = (int)fx, y0 = (int)fy;
                    int x1 = System.Math.Min(w - 1, x0 + 1), y1 = System.Math.Min(h - 1, y0 + 1);
                    double ax = fx - x0, ay = fy - y0;
                    byte* p00 = sb + (long)y0 * sStride + x0 * ps;
                    byte* p01 = sb + (long)y0 * sStride + x1 * ps;
                    byte* p10 = sb + (long)y1 * sStride + x0 * ps;
                    byte* p11 = sb + (long)y1 * sStride + x1 * ps;
                    for (int c = 0; c < ps; c++)
                    {
                        double top = p00[c] + (p01[c] - p00[c]) * ax;
                        double bot = p10[c] + (p11[c] - p10[c]) * ax;
                        d[c] = (byte)(top + (bot - top) * ay + 0.5);
                    }
                }
            }
            return dst;
        }
    }
}
