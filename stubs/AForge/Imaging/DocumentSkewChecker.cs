// Stand-in for AForge.Imaging.DocumentSkewChecker (AForge.NET library): estimates the skew of
// the text lines of a grayscale document image with a Hough-style vote over the lower edges of
// dark strokes.
using System;
using System.Collections.Generic;
using System.Drawing.Imaging;

namespace AForge.Imaging
{
    public class DocumentSkewChecker
    {
        private double maxSkewToDetect = 30;

        public DocumentSkewChecker() { }

        /// <summary>Largest skew, in degrees either way, that is searched.</summary>
        public double MaxSkewToDetect
        {
            get { return maxSkewToDetect; }
            set { maxSkewToDetect = System.Math.Max(0, System.Math.Min(45, value)); }
        }

        /// <summary>Angle step of the search, in degrees.</summary>
        public double StepAngle { get; set; } = 0.1;

        /// <summary>The skew of the lines in degrees, counter-clockwise as seen on screen (a line
        /// rising to the right gives a positive angle). Rotating the image by minus this angle
        /// straightens it. 8 bpp images only; dark (below 128) is ink.</summary>
        public unsafe double GetSkewAngle(UnmanagedImage image)
        {
            if (image.PixelFormat != PixelFormat.Format8bppIndexed)
                throw new UnsupportedImageFormatException("Unsupported pixel format of the source image.");

            int w = image.Width, h = image.Height, stride = image.Stride;
            byte* b = (byte*)image.ImageData.ToPointer();
            var xs = new List<int>();
            var ys = new List<int>();
            for (int y = 0; y < h - 1; y++)
            {
                byte* row = b + (long)y * stride;
                byte* below = row + stride;
                for (int x = 0; x < w; x++)
                {
                    if (row[x] < 128 && below[x] >= 128)
                    {
                        xs.Add(x); ys.Add(y);
                    }
                }
            }
            if (xs.Count == 0) return 0;

            // Keep the vote affordable on large pages.
            int step = System.Math.Max(1, xs.Count / 60000);
            double best = 0, bestScore = -1;
            int n = (int)System.Math.Round(maxSkewToDetect / StepAngle);
            int offset = w + 1;
            var bins = new int[h + 2 * w + 3];
            for (int k = -n; k <= n; k++)
            {
                double angle = k * StepAngle;
                double t = System.Math.Tan(angle * System.Math.PI / 180);
                Array.Clear(bins, 0, bins.Length);
                for (int i = 0; i < xs.Count; i += step)
                {
                    // line y = -x * tan(angle) + c, so c = y + x * tan(angle)
                    int c = (int)System.Math.Round(ys[i] + xs[i] * t) + offset;
                    if (c >= 0 && c < bins.Length) bins[c]++;
                }
                double score = 0;
                foreach (int v in bins) score += (double)v * v;
                if (score > bestScore || (score == bestScore && System.Math.Abs(angle) < System.Math.Abs(best)))
                {
                    bestScore = score;
                    best = angle;
                }
            }
            return best;
        }
    }
}
