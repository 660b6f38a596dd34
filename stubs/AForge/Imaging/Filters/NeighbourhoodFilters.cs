// Stand-in for AForge.Imaging.Filters Mean, Median, Sharpen, Edges, SobelEdgeDetector,
// ConservativeSmoothing, Erosion3x3 and Opening (AForge.NET library): 3x3 neighbourhood filters.
using System;
using System.Collections.Generic;
using System.Drawing.Imaging;

namespace AForge.Imaging.Filters
{
    /// <summary>Each value becomes the mean of its 3x3 neighbourhood.</summary>
    public class Mean : BaseInPlaceFilter
    {
        private readonly Dictionary<PixelFormat, PixelFormat> formats = Same(AllFormats);
        public override Dictionary<PixelFormat, PixelFormat> FormatTranslations { get { return formats; } }
        protected override void ProcessFilter(UnmanagedImage image)
        {
            Px.Convolve3x3(image, new[] { 1, 1, 1, 1, 1, 1, 1, 1, 1 }, 9);
        }
    }

    /// <summary>Each value becomes the median of its 3x3 neighbourhood.</summary>
    public class Median : BaseInPlaceFilter
    {
        private readonly Dictionary<PixelFormat, PixelFormat> formats = Same(AllFormats);
        public override Dictionary<PixelFormat, PixelFormat> FormatTranslations { get { return formats; } }
        protected override void ProcessFilter(UnmanagedImage image)
        {
            var tmp = new byte[9];
            Px.Neighbourhood3x3(image, nb =>
            {
                Array.Copy(nb, tmp, 9);
                Array.Sort(tmp);
                return tmp[4];
            });
        }
    }

    /// <summary>Sharpening kernel: 5 times the pixel minus its four direct neighbours.</summary>
    public class Sharpen : BaseInPlaceFilter
    {
        private readonly Dictionary<PixelFormat, PixelFormat> formats = Same(AllFormats);
        public override Dictionary<PixelFormat, PixelFormat> FormatTranslations { get { return formats; } }
        protected override void ProcessFilter(UnmanagedImage image)
        {
            Px.Convolve3x3(image, new[] { 0, -1, 0, -1, 5, -1, 0, -1, 0 }, 1);
        }
    }

    /// <summary>Laplacian edges: 4 times the pixel minus its four direct neighbours, clamped.</summary>
    public class Edges : BaseInPlaceFilter
    {
        private readonly Dictionary<PixelFormat, PixelFormat> formats = Same(AllFormats);
        public override Dictionary<PixelFormat, PixelFormat> FormatTranslations { get { return formats; } }
        protected override void ProcessFilter(UnmanagedImage image)
        {
            Px.Convolve3x3(image, new[] { 0, -1, 0, -1, 4, -1, 0, -1, 0 }, 1);
        }
    }

    /// <summary>8 bpp Sobel gradient magnitude (|Gx| + |Gy|, capped at 255); the one-pixel
    /// frame of the image becomes 0.</summary>
    public class SobelEdgeDetector : BaseInPlaceFilter
    {
        private readonly Dictionary<PixelFormat, PixelFormat> formats = Same(PixelFormat.Format8bppIndexed);
        public override Dictionary<PixelFormat, PixelFormat> FormatTranslations { get { return formats; } }
        protected override void ProcessFilter(UnmanagedImage image)
        {
            int w = image.Width, h = image.Height;
            byte[] s = Px.Plane(image, 0);
            var d = new byte[s.Length];
            for (int y = 1; y < h - 1; y++)
            {
                for (int x = 1; x < w - 1; x++)
                {
                    int i = y * w + x;
                    int gx = s[i - w + 1] + 2 * s[i + 1] + s[i + w + 1] - s[i - w - 1] - 2 * s[i - 1] - s[i + w - 1];
                    int gy = s[i + w - 1] + 2 * s[i + w] + s[i + w + 1] - s[i - w - 1] - 2 * s[i - w] - s[i - w + 1];
                    int g = System.Math.Abs(gx) + System.Math.Abs(gy);
                    d[i] = (byte)(g > 255 ? 255 : g);
                }
            }
            Px.SetPlane(image, 0, d);
        }
    }

    /// <summary>Each value is clamped to the range of its eight neighbours, removing lone spikes.</summary>
    public class ConservativeSmoothing : BaseInPlaceFilter
    {
        private readonly Dictionary<PixelFormat, PixelFormat> formats = Same(AllFormats);
        public override Dictionary<PixelFormat, PixelFormat> FormatTranslations { get { return formats; } }
        protected override void ProcessFilter(UnmanagedImage image)
        {
            Px.Neighbourhood3x3(image, nb =>
            {
                byte min = 255, max = 0;
                for (int i = 0; i < 9; i++)
                {
                    if (i == 4) continue;
                    if (nb[i] < min) min = nb[i];
                    if (nb[i] > max) max = nb[i];
                }
                byte v = nb[4];
                return v < min ? min : (v > max ? max : v);
            });
        }
    }

    /// <summary>Each value becomes the minimum of its 3x3 neighbourhood (dark areas grow).</summary>
    public class Erosion3x3 : BaseInPlaceFilter
    {
        private readonly Dictionary<PixelFormat, PixelFormat> formats = Same(PixelFormat.Format8bppIndexed);
        public override Dictionary<PixelFormat, PixelFormat> FormatTranslations { get { return formats; } }
        protected override void ProcessFilter(UnmanagedImage image)
        {
            Px.Neighbourhood3x3(image, Min);
        }

        internal static byte Min(byte[] nb)
        {
            byte m = 255;
            for (int i = 0; i < 9; i++) if (nb[i] < m) m = nb[i];
            return m;
        }

        internal static byte Max(byte[] nb)
        {
            byte m = 0;
            for (int i = 0; i < 9; i++) if (nb[i] > m) m = nb[i];
            return m;
        }
    }

    /// <summary>Morphological opening with a 3x3 square: erosion (minimum) then dilation
    /// (maximum), which removes light specks smaller than the square.</summary>
    public class Opening : BaseInPlaceFilter
    {
        private readonly Dictionary<PixelFormat, PixelFormat> formats = Same(AllFormats);
        public override Dictionary<PixelFormat, PixelFormat> FormatTranslations { get { return formats; } }
        protected override void ProcessFilter(UnmanagedImage image)
        {
            Px.Neighbourhood3x3(image, Erosion3x3.Min);
            Px.Neighbourhood3x3(image, Erosion3x3.Max);
        }
    }
}
