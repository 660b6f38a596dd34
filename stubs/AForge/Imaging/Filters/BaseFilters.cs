// Stand-in for the filter base of AForge.Imaging.Filters (AForge.NET library): the Apply and
// ApplyInPlace entry points over Bitmap and UnmanagedImage shared by every filter here.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;

namespace AForge.Imaging.Filters
{
    /// <summary>A filter that changes the image's pixels where they are.</summary>
    public abstract class BaseInPlaceFilter
    {
        public abstract Dictionary<PixelFormat, PixelFormat> FormatTranslations { get; }

        protected abstract void ProcessFilter(UnmanagedImage image);

        private void CheckFormat(PixelFormat format)
        {
            if (!FormatTranslations.ContainsKey(format))
                throw new UnsupportedImageFormatException("Source pixel format is not supported by the filter: " + format);
        }

        public Bitmap Apply(Bitmap image)
        {
            CheckFormat(image.PixelFormat);
            using (var u = UnmanagedImage.FromManagedImage(image))
            {
                ProcessFilter(u);
                Bitmap result = u.ToManagedImage();
                if (image.HorizontalResolution > 0 && image.VerticalResolution > 0)
                    result.SetResolution(image.HorizontalResolution, image.VerticalResolution);
                return result;
            }
        }

        public UnmanagedImage Apply(UnmanagedImage image)
        {
            CheckFormat(image.PixelFormat);
            UnmanagedImage result = image.Clone();
            ProcessFilter(result);
            return result;
        }

        public void ApplyInPlace(UnmanagedImage image)
        {
            CheckFormat(image.PixelFormat);
            ProcessFilter(image);
        }

        public void ApplyInPlace(Bitmap image)
        {
            CheckFormat(image.PixelFormat);
            BitmapData data = image.LockBits(new Rectangle(0, 0, image.Width, image.Height), ImageLockMode.ReadWrite, image.PixelFormat);
            try
            {
                using (var u = new UnmanagedImage(data))
                {
                    ProcessFilter(u);
                }
            }
            finally
            {
                image.UnlockBits(data);
            }
        }

        internal static Dictionary<PixelFormat, PixelFormat> Same(params PixelFormat[] formats)
        {
            var d = new Dictionary<PixelFormat, PixelFormat>();
            foreach (var f in formats) d[f] = f;
            return d;
        }

        internal static readonly PixelFormat[] AllFormats =
        {
            PixelFormat.Format8bppIndexed, PixelFormat.Format24bppRgb, PixelFormat.Format32bppRgb,
            PixelFormat.Format32bppArgb, PixelFormat.Format32bppPArgb
        };
    }

    /// <summary>A filter that makes a new image (other size or format).</summary>
    public abstract class BaseTransformationFilter
    {
        public abstract Dictionary<PixelFormat, PixelFormat> FormatTranslations { get; }

        protected abstract UnmanagedImage ProcessFilter(UnmanagedImage source);

        private void CheckFormat(PixelFormat format)
        {
            if (!FormatTranslations.ContainsKey(format))
                throw new UnsupportedImageFormatException("Source pixel format is not supported by the filter: " + format);
        }

        /// <summary>A new bitmap; it keeps the source's resolution.</summary>
        public Bitmap Apply(Bitmap image)
        {
            CheckFormat(image.PixelFormat);
            using (var u = UnmanagedImage.FromManagedImage(image))
            using (var r = ProcessFilter(u))
            {
                Bitmap result = r.ToManagedImage();
                if (image.HorizontalResolution > 0 && image.VerticalResolution > 0)
                    result.SetResolution(image.HorizontalResolution, image.VerticalResolution);
                return result;
            }
        }

        public UnmanagedImage Apply(UnmanagedImage image)
        {
            CheckFormat(image.PixelFormat);
            return ProcessFilter(image);
        }
    }

    /// <summary>Pixel access helpers shared by the filters.</summary>
    internal static unsafe class Px
    {
        public static byte* Row(UnmanagedImage img, int y)
        {
            return (byte*)img.ImageData.ToPointer() + (long)y * img.Stride;
        }

        /// <summary>Colour channels to process (alpha of 32 bpp is left alone).</summary>
        public static int Channels(UnmanagedImage img)
        {
            int ps = img.PixelSize;
            return ps == 4 ? 3 : ps;
        }

        /// <summary>A managed copy of channel c, indexed y * width + x.</summary>
        public static byte[] Plane(UnmanagedImage img, int c)
        {
            int w = img.Width, h = img.Height, ps = img.PixelSize;
            var a = new byte[w * h];
            for (int y = 0; y < h; y++)
            {
                byte* r = Row(img, y) + c;
                for (int x = 0; x < w; x++) a[y * w + x] = r[x * ps];
            }
            return a;
        }

        public static void SetPlane(UnmanagedImage img, int c, byte[] a)
        {
            int w = img.Width, h = img.Height, ps = img.PixelSize;
            for (int y = 0; y < h; y++)
            {
                byte* r = Row(img, y) + c;
                for (int x = 0; x < w; x++) r[x * ps] = a[y * w + x];
            }
        }

        public static byte Clamp(double v)
        {
            if (v < 0) return 0;
            if (v > 255) return 255;
            return (byte)(v + 0.5);
        }

        /// <summary>Runs f over the 3x3 neighbourhood of every pixel of every colour channel;
        /// edge pixels repeat the nearest row/column.</summary>
        public static void Neighbourhood3x3(UnmanagedImage img, Func<byte[], byte> f)
        {
            int w = img.Width, h = img.Height;
            var nb = new byte[9];
            for (int c = 0; c < Channels(img); c++)
            {
                byte[] src = Plane(img, c);
                var dst = new byte[src.Length];
                for (int y = 0; y < h; y++)
                {
                    for (int x = 0; x < w; x++)
                    {
                        int k = 0;
                        for (int dy = -1; dy <= 1; dy++)
                        {
                            int yy = System.Math.Min(h - 1, System.Math.Max(0, y + dy));
                            for (int dx = -1; dx <= 1; dx++)
                            {
                                int xx = System.Math.Min(w - 1, System.Math.Max(0, x + dx));
                                nb[k++] = src[yy * w + xx];
                            }
                        }
                        dst[y * w + x] = f(nb);
                    }
                }
                SetPlane(img, c, dst);
            }
        }

        public static void Convolve3x3(UnmanagedImage img, int[] kernel, int divisor)
        {
            Neighbourhood3x3(img, nb =>
            {
                int s = 0;
                for (int i = 0; i < 9; i++) s += nb[i] * kernel[i];
                return Clamp((double)s / divisor);
            });
        }
    }
}
