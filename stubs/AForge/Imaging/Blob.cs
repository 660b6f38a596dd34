// Stand-in for AForge.Imaging.Blob and BlobCounter (AForge.NET library): labels the connected
// areas of non-black pixels of an image (black is the background) and measures each of them.
using System;
using System.Collections.Generic;
using System.Drawing;

namespace AForge.Imaging
{
    public class Blob
    {
        public Blob(int id, Rectangle rect)
        {
            ID = id;
            Rectangle = rect;
        }

        public int ID { get; internal set; }
        public Rectangle Rectangle { get; internal set; }
        public int Area { get; internal set; }
        /// <summary>Area divided by the area of the bounding rectangle (0..1).</summary>
        public double Fullness { get; internal set; }
        public AForge.Point CenterOfGravity { get; internal set; }
    }

    public class BlobCounter
    {
        private Blob[] blobs = new Blob[0];

        public BlobCounter() { }

        /// <summary>Finds the 8-connected areas of pixels that are not black. Blobs are numbered
        /// from 1 in the order their first pixel is met, scanning rows top to bottom.</summary>
        public unsafe void ProcessImage(UnmanagedImage image)
        {
            // Unlike AForge's BlobCounter, this stub checks nothing before scanning. That class
            // throws UnsupportedImageFormatException for formats other than 8 bpp indexed, 24 bpp
            // and 32 bpp colour, and InvalidImagePropertiesException for an image one pixel wide.
            // This stub reads PixelSize bytes per pixel of any format and takes any width.
            int w = image.Width, h = image.Height, stride = image.Stride, ps = image.PixelSize;
            int channels = ps == 4 ? 3 : ps;
            var fg = new bool[w * h];
            byte* b = (byte*)image.ImageData.ToPointer();
            for (int y = 0; y < h; y++)
            {
                byte* row = b + (long)y * stride;
                for (int x = 0; x < w; x++)
                {
                    byte* p = row + x * ps;
                    for (int c = 0; c < channels; c++)
                        if (p[c] != 0) { fg[y * w + x] = true; break; }
                }
            }

            var labels = new int[w * h];
            var result = new List<Blob>();
            var stack = new Stack<int>();
            int next = 0;
            for (int start = 0; start < fg.Length; start++)
            {
                if (!fg[start] || labels[start] != 0) continue;
                next++;
                int minX = int.MaxValue, minY = int.MaxValue, maxX = -1, maxY = -1, area = 0;
                double sx = 0, sy = 0;
                labels[start] = next;
                stack.Push(start);
                while (stack.Count > 0)
                {
                    int i = stack.Pop();
                    int x = i % w, y = i / w;
                    area++; sx += x; sy += y;
                    if (x < minX) minX = x;
                    if (x > maxX) maxX = x;
                    if (y < minY) minY = y;
                    if (y > maxY) maxY = y;
                    for (int dy = -1; dy <= 1; dy++)
                    {
                        int ny = y + dy;
                        if (ny < 0 || ny >= h) continue;
                        for (int dx = -1; dx <= 1; dx++)
                        {
                            int nx = x + dx;
                            if (nx < 0 || nx >= w) continue;
                            int j = ny * w + nx;
                            if (fg[j] && labels[j] == 0)
                            {
                                labels[j] = next;
                                stack.Push(j);
                            }
                        }
                    }
                }
                var rect = new Rectangle(minX, minY, maxX - minX + 1, maxY - minY + 1);
                var blob = new Blob(next, rect);
                blob.Area = area;
                blob.Fullness = (double)area / ((double)rect.Width * rect.Height);
                blob.CenterOfGravity = new AForge.Point((float)(sx / area), (float)(sy / area));
                result.Add(blob);
            }
            blobs = result.ToArray();
        }

        public Blob[] GetObjectsInformation()
        {
            return (Blob[])blobs.Clone();
        }
    }
}
