// Stand-in for AForge.Imaging.UnmanagedImage (AForge.NET library): an image held in unmanaged
// memory (8 bpp grayscale rows at ImageData + y * Stride, or 24/32 bpp BGR(A)), either over the
// locked bits of a Bitmap or in its own memory.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Runtime.InteropServices;

namespace AForge.Imaging
{
    public class UnsupportedImageFormatException : ArgumentException
    {
        public UnsupportedImageFormatException(string message) : base(message) { }
    }

    public class UnmanagedImage : IDisposable
    {
        private IntPtr imageData;
        private readonly int width, height, stride;
        private readonly PixelFormat pixelFormat;
        private bool ownsMemory;

        public UnmanagedImage(IntPtr imageData, int width, int height, int stride, PixelFormat pixelFormat)
        {
            this.imageData = imageData;
            this.width = width;
            this.height = height;
            this.stride = stride;
            this.pixelFormat = pixelFormat;
        }

        /// <summary>A view over locked bitmap bits: the memory stays the bitmap's.</summary>
        public UnmanagedImage(BitmapData bitmapData)
            : this(bitmapData.Scan0, bitmapData.Width, bitmapData.Height, bitmapData.Stride, bitmapData.PixelFormat)
        {
        }

        ~UnmanagedImage() { Free(); }

        public IntPtr ImageData { get { return imageData; } }
        public int Width { get { return width; } }
        public int Height { get { return height; } }
        public int Stride { get { return stride; } }
        public PixelFormat PixelFormat { get { return pixelFormat; } }

        public void Dispose()
        {
            Free();
            GC.SuppressFinalize(this);
        }

        private void Free()
        {
            if (ownsMemory && imageData != IntPtr.Zero)
            {
                Marshal.FreeHGlobal(imageData);
                imageData = IntPtr.Zero;
                ownsMemory = false;
            }
        }

        internal static int BytesPerPixel(PixelFormat format)
        {
            switch (format)
            {
                case PixelFormat.Format8bppIndexed: return 1;
                case PixelFormat.Format24bppRgb: return 3;
                case PixelFormat.Format32bppRgb:
                case PixelFormat.Format32bppArgb:
                case PixelFormat.Format32bppPArgb: return 4;
                // Only 8, 24 and 32 bpp formats pass here, so Create, FromManagedImage and
                // PixelSize in this stub throw for 16 bpp grayscale, 48 bpp and 64 bpp images,
                // which AForge also accepts.
                default:
                    throw new UnsupportedImageFormatException("Unsupported pixel format of the source image: " + format);
            }
        }

        internal int PixelSize { get { return BytesPerPixel(pixelFormat); } }

        /// <summary>A new zero-filled (black) image in its own memory.</summary>
        public static UnmanagedImage Create(int width, int height, PixelFormat pixelFormat)
        {
            if (width <= 0 || height <= 0)
                throw new InvalidImagePropertiesException("Invalid image size: " + width + "x" + height + ".");
            int bpp = BytesPerPixel(pixelFormat);
            int stride = (width * bpp + 3) & ~3;
            IntPtr mem = Marshal.AllocHGlobal(stride * height);
            unsafe
            {
                byte* p = (byte*)mem.ToPointer();
                for (long i = 0, n = (long)stride * height; i < n; i++) p[i] = 0;
            }
            var img = new UnmanagedImage(mem, width, height, stride, pixelFormat);
            img.ownsMemory = true;
            return img;
        }

        public static UnmanagedImage FromManagedImage(Bitmap image)
        {
            BytesPerPixel(image.PixelFormat);
            BitmapData data = image.LockBits(new Rectangle(0, 0, image.Width, image.Height), ImageLockMode.ReadOnly, image.PixelFormat);
            try
            {
                return FromManagedImage(data);
            }
            finally
            {
                image.UnlockBits(data);
            }
        }

        public static UnmanagedImage FromManagedImage(BitmapData imageData)
        {
            var img = Create(imageData.Width, imageData.Height, imageData.PixelFormat);
            CopyRows(imageData.Scan0, imageData.Stride, img.imageData, img.stride, img.width * img.PixelSize, img.height);
            return img;
        }

        internal static unsafe void CopyRows(IntPtr src, int srcStride, IntPtr dst, int dstStride, int rowBytes, int rows)
        {
            byte* s = (byte*)src.ToPointer();
            byte* d = (byte*)dst.ToPointer();
            for (int y = 0; y < rows; y++)
            {
                byte* sr = s + (long)y * srcStride;
                byte* dr = d + (long)y * dstStride;
                for (int i = 0; i < rowBytes; i++) dr[i] = sr[i];
            }
        }

        public UnmanagedImage Clone()
        {
            var img = Create(width, height, pixelFormat);
            CopyRows(imageData, stride, img.imageData, img.stride, width * PixelSize, height);
            return img;
        }

        /// <summary>A new Bitmap holding a copy of the pixels (8 bpp gets a grayscale palette),
        /// at the 96 dpi that GDI+ gives new bitmaps on Windows.</summary>
        public Bitmap ToManagedImage()
        {
            var bmp = new Bitmap(width, height, pixelFormat);
            bmp.SetResolution(96, 96);
            if (pixelFormat == PixelFormat.Format8bppIndexed) SetGrayscalePalette(bmp);
            BitmapData data = bmp.LockBits(new Rectangle(0, 0, width, height), ImageLockMode.WriteOnly, pixelFormat);
            try
            {
                CopyRows(imageData, stride, data.Scan0, data.Stride, width * PixelSize, height);
            }
            finally
            {
                bmp.UnlockBits(data);
            }
            return bmp;
        }

        internal static void SetGrayscalePalette(Bitmap bmp)
        {
            ColorPalette pal = bmp.Palette;
            for (int i = 0; i < 256; i++) pal.Entries[i] = Color.FromArgb(i, i, i);
            bmp.Palette = pal;
        }

        public Color GetPixel(IntPoint point) { return GetPixel(point.X, point.Y); }

        public unsafe Color GetPixel(int x, int y)
        {
            if (x < 0 || y < 0 || x >= width || y >= height)
                throw new ArgumentOutOfRangeException("x", "The point is outside the image.");
            byte* p = (byte*)imageData.ToPointer() + (long)y * stride + x * PixelSize;
            switch (pixelFormat)
            {
                case PixelFormat.Format8bppIndexed: return Color.FromArgb(p[0], p[0], p[0]);
                case PixelFormat.Format24bppRgb:
                case PixelFormat.Format32bppRgb: return Color.FromArgb(p[2], p[1], p[0]);
                default: return Color.FromArgb(p[3], p[2], p[1], p[0]);
            }
        }

        public unsafe void SetPixel(int x, int y, Color color)
        {
            if (x < 0 || y < 0 || x >= width || y >= height) return;
            byte* p = (byte*)imageData.ToPointer() + (long)y * stride + x * PixelSize;
            switch (pixelFormat)
            {
                case PixelFormat.Format8bppIndexed:
                    p[0] = (byte)(0.2125 * color.R + 0.7154 * color.G + 0.0721 * color.B);
                    break;
                case PixelFormat.Format24bppRgb:
                case PixelFormat.Format32bppRgb:
                    p[0] = color.B; p[1] = color.G; p[2] = color.R;
                    break;
                default:
                    p[0] = color.B; p[1] = color.G; p[2] = color.R; p[3] = color.A;
                    break;
            }
        }

        /// <summary>Paints the listed points; points outside the image are skipped.</summary>
        public void SetPixels(List<IntPoint> coordinates, Color color)
        {
            foreach (IntPoint p in coordinates) SetPixel(p.X, p.Y, color);
        }

        /// <summary>Every pixel that is not black (any channel above zero).</summary>
        public unsafe List<IntPoint> CollectActivePixels()
        {
            var list = new List<IntPoint>();
            int ps = PixelSize;
            int channels = ps == 4 ? 3 : ps;
            byte* b = (byte*)imageData.ToPointer();
            for (int y = 0; y < height; y++)
            {
                byte* row = b + (long)y * stride;
                for (int x = 0; x < width; x++)
                {
                    byte* p = row + x * ps;
                    for (int c = 0; c < channels; c++)
                    {
                        if (p[c] != 0) { list.Add(new IntPoint(x, y)); break; }
                    }
                }
            }
            return list;
        }
    }

    public class InvalidImagePropertiesException : ArgumentException
    {
        public InvalidImagePropertiesException(string message) : base(message) { }
    }
}
