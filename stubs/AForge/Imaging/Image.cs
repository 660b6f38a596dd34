// Stand-in for AForge.Imaging.Image (AForge.NET library): bitmap copies in another pixel format.
using System;
using System.Drawing;
using System.Drawing.Imaging;

namespace AForge.Imaging
{
    public static class Image
    {
        /// <summary>A copy of the bitmap in the given format; 8 bpp indexed gets BT.709 gray
        /// levels and a grayscale palette. The resolution is kept.</summary>
        public static Bitmap Clone(Bitmap source, PixelFormat format)
        {
            Bitmap result;
            if (format == PixelFormat.Format8bppIndexed)
            {
                using (var rgb = Clone(source, PixelFormat.Format24bppRgb))
                using (var u = UnmanagedImage.FromManagedImage(rgb))
                using (var g = AForge.Imaging.Filters.Grayscale.CommonAlgorithms.BT709.Apply(u))
                {
                    result = g.ToManagedImage();
                }
            }
            else
            {
                result = new Bitmap(source.Width, source.Height, format);
                using (Graphics gr = Graphics.FromImage(result))
                {
                    gr.DrawImage(source, new Rectangle(0, 0, source.Width, source.Height));
                }
            }
            if (source.HorizontalResolution > 0 && source.VerticalResolution > 0)
                result.SetResolution(source.HorizontalResolution, source.VerticalResolution);
            return result;
        }
    }
}
