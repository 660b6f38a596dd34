// Stand-in for the document-recognition templates (ADR*) and the anchor search
// (CreateAnchorTemplate, FindAnchor) of GdPictureImaging (GdPicture.NET 9 imaging SDK).
// Both are a real image-similarity measure: the normalized cross-correlation of grey levels.
// An ADR template is a 48x48 grey thumbnail of the caller's file plus its aspect ratio; the
// closest template is the one best correlated with the file's thumbnail, and the confidence is
// that correlation in percent. An anchor is the caller's area of an image, searched for in the
// area of interest of another image, coarse to fine; the accuracy is the correlation in percent.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;

namespace GdPicture9
{
    public partial class GdPictureImaging
    {
        private const int ThumbSize = 48;

        private sealed class AdrTemplate
        {
            public int Id;
            public string Tag = "";
            public double Aspect;
            public double[] Thumb;
            public double LastConfidence;
        }

        private readonly List<AdrTemplate> _templates = new List<AdrTemplate>();
        private int _lastTemplateId;
        private double _lastConfidence;

        public GdPictureStatus ADRStartNewTemplateConfig()
        {
            _templates.Clear();
            _lastConfidence = 0;
            return Fail(GdPictureStatus.OK);
        }

        /// <summary>Adds a template made from the image file; returns its id, 0 on failure.</summary>
        public int ADRCreateTemplateFromFile(string filePath)
        {
            int img = CreateGdPictureImageFromFile(filePath);
            if (img == 0) return 0;
            try
            {
                ImageEntry e = ImageStore.Get(img);
                Pix p = Pixels.Read(e.Bitmap);
                AdrTemplate t = new AdrTemplate { Id = ++_lastTemplateId, Aspect = p.W / (double)p.H, Thumb = Thumbnail(p) };
                _templates.Add(t);
                Fail(GdPictureStatus.OK);
                return t.Id;
            }
            catch (Exception ex)
            {
                Fail(ex);
                return 0;
            }
            finally
            {
                ImageStore.Release(img);
            }
        }

        public int ADRCreateTemplateFromFileICM(string filePath)
        {
            // Forwards to ADRCreateTemplateFromFile, so the file is read with no colour
            // management; in GdPicture the ICM variant applies the image's colour profile when it
            // loads the file.
            return ADRCreateTemplateFromFile(filePath);
        }

        public GdPictureStatus ADRSetTemplateTag(int templateId, string tag)
        {
            AdrTemplate t = Template(templateId);
            if (t == null) return _stat;
            t.Tag = tag ?? "";
            return Fail(GdPictureStatus.OK);
        }

        public string ADRGetTemplateTag(int templateId)
        {
            AdrTemplate t = Template(templateId);
            return t == null ? "" : t.Tag;
        }

        public int ADRGetTemplateCount()
        {
            return _templates.Count;
        }

        /// <summary>Id of the template at the position (1 to the count).</summary>
        public int ADRGetTemplateID(int templateNo)
        {
            if (templateNo < 1 || templateNo > _templates.Count)
            {
                Fail(GdPictureStatus.InvalidParameter);
                return 0;
            }
            Fail(GdPictureStatus.OK);
            return _templates[templateNo - 1].Id;
        }

        /// <summary>The template closest to the image file (0 when there are none); confidences are kept.</summary>
        public int ADRGetCloserTemplateForFile(string filePath)
        {
            _lastConfidence = 0;
            if (_templates.Count == 0)
            {
                Fail(GdPictureStatus.TemplateNotFound);
                return 0;
            }
            int img = CreateGdPictureImageFromFile(filePath);
            if (img == 0) return 0;
            try
            {
                Pix p = Pixels.Read(ImageStore.Get(img).Bitmap);
                double[] thumb = Thumbnail(p);
                double aspect = p.W / (double)p.H;
                AdrTemplate best = null;
                foreach (AdrTemplate t in _templates)
                {
                    double ncc = Correlation(thumb, t.Thumb);
                    // A page of another shape is less likely the same document.
                    double shape = Math.Min(aspect, t.Aspect) / Math.Max(aspect, t.Aspect);
                    t.LastConfidence = Math.Round(Math.Max(0, ncc) * shape * 100, 2);
                    if (best == null || t.LastConfidence > best.LastConfidence) best = t;
                }
                _lastConfidence = best.LastConfidence;
                Fail(GdPictureStatus.OK);
                return best.Id;
            }
            catch (Exception ex)
            {
                Fail(ex);
                return 0;
            }
            finally
            {
                ImageStore.Release(img);
            }
        }

        public int ADRGetCloserTemplateForFileICM(string filePath)
        {
            // Same matching as ADRGetCloserTemplateForFile, with no colour management on loading,
            // unlike GdPicture's ICM variant.
            return ADRGetCloserTemplateForFile(filePath);
        }

        /// <summary>Confidence (percent) of the last ADRGetCloserTemplateForFile match.</summary>
        public double ADRGetLastConfidence()
        {
            return _lastConfidence;
        }

        public double ADRGetLastConfidenceFromTemplate(int templateId)
        {
            AdrTemplate t = Template(templateId);
            return t == null ? 0 : t.LastConfidence;
        }

        /// <summary>Writes the templates (id, tag, aspect, thumbnail) to a text file.</summary>
        public GdPictureStatus ADRSaveTemplateConfig(string filePath)
        {
            try
            {
                StringBuilder sb = new StringBuilder();
                sb.Append("GdPicture9-ADR 1\n");
                foreach (AdrTemplate t in _templates)
                {
                    sb.Append(t.Id.ToString(CultureInfo.InvariantCulture)).Append('\t')
                      .Append(Convert.ToBase64String(Encoding.UTF8.GetBytes(t.Tag))).Append('\t')
                      .Append(t.Aspect.ToString("R", CultureInfo.InvariantCulture)).Append('\t')
                      .Append(string.Join(",", t.Thumb.Select(v => v.ToString("R", CultureInfo.InvariantCulture)))).Append('\n');
                }
                File.WriteAllText(PathHelper.ForWrite(filePath), sb.ToString());
                return Fail(GdPictureStatus.OK);
            }
            catch (Exception ex)
            {
                return Fail(ex);
            }
        }

        private AdrTemplate Template(int id)
        {
            AdrTemplate t = _templates.FirstOrDefault(x => x.Id == id);
            Fail(t == null ? GdPictureStatus.TemplateNotFound : GdPictureStatus.OK);
            return t;
        }

        /// <summary>Mean grey level of each cell of a 48x48 grid laid over the image.</summary>
        private static double[] Thumbnail(Pix p)
        {
            double[] t = new double[ThumbSize * ThumbSize];
            int[] n = new int[t.Length];
            for (int y = 0; y < p.H; y++)
            {
                int ty = Math.Min(ThumbSize - 1, y * ThumbSize / p.H);
                for (int x = 0; x < p.W; x++)
                {
                    int i = ty * ThumbSize + Math.Min(ThumbSize - 1, x * ThumbSize / p.W);
                    t[i] += p.Lum(x, y);
                    n[i]++;
                }
            }
            for (int i = 0; i < t.Length; i++) t[i] = n[i] > 0 ? t[i] / n[i] : 0;
            return t;
        }

        /// <summary>Normalized cross-correlation of two equal-length series (-1..1).</summary>
        private static double Correlation(double[] a, double[] b)
        {
            double ma = a.Average(), mb = b.Average(), sab = 0, saa = 0, sbb = 0;
            for (int i = 0; i < a.Length; i++)
            {
                double da = a[i] - ma, db = b[i] - mb;
                sab += da * db; saa += da * da; sbb += db * db;
            }
            if (saa <= 0 || sbb <= 0) return saa <= 0 && sbb <= 0 && Math.Abs(ma - mb) < 8 ? 1 : 0;
            return sab / Math.Sqrt(saa * sbb);
        }

        #region anchors

        private static readonly Dictionary<int, byte[]> AnchorPixels = new Dictionary<int, byte[]>();
        private static readonly Dictionary<int, Size> AnchorSizes = new Dictionary<int, Size>();
        private static int _lastAnchorId;

        /// <summary>Keeps the area of the image as an anchor to search for; returns its id, 0 on failure.</summary>
        public int CreateAnchorTemplate(int imageId, int left, int top, int width, int height)
        {
            ImageEntry e = Entry(imageId);
            if (e == null) return 0;
            if (!ClampArea(e.Bitmap.Width, e.Bitmap.Height, ref left, ref top, ref width, ref height))
            {
                Fail(GdPictureStatus.InvalidParameter);
                return 0;
            }
            Pix p = Pixels.Crop(Pixels.Read(e.Bitmap), left, top, width, height);
            lock (AnchorPixels)
            {
                int id = ++_lastAnchorId;
                AnchorPixels[id] = p.Gray();
                AnchorSizes[id] = new Size(width, height);
                Fail(GdPictureStatus.OK);
                return id;
            }
        }

        public GdPictureStatus DeleteAnchorTemplate(int anchorTemplateId)
        {
            lock (AnchorPixels)
            {
                bool had = AnchorPixels.Remove(anchorTemplateId);
                AnchorSizes.Remove(anchorTemplateId);
                return Fail(had ? GdPictureStatus.OK : GdPictureStatus.TemplateNotFound);
            }
        }

        /// <summary>
        /// Searches the area (left, top, width, height) of the image for the anchor: gives back
        /// the best match's box and its accuracy (correlation in percent).
        /// </summary>
        public GdPictureStatus FindAnchor(int imageId, int anchorTemplateId, OMRMode mode, int left, int top, int width, int height,
                                         ref int anchorLeft, ref int anchorTop, ref int anchorWidth, ref int anchorHeight, ref double accuracy)
        {
            ImageEntry e = Entry(imageId);
            if (e == null) return _stat;
            byte[] tpl;
            Size ts;
            lock (AnchorPixels)
            {
                if (!AnchorPixels.TryGetValue(anchorTemplateId, out tpl)) return Fail(GdPictureStatus.TemplateNotFound);
                ts = AnchorSizes[anchorTemplateId];
            }
            try
            {
                Pix p = Pixels.Read(e.Bitmap);
                if (width <= 0 || height <= 0) { left = 0; top = 0; width = p.W; height = p.H; }
                if (!ClampArea(p.W, p.H, ref left, ref top, ref width, ref height) || width < ts.Width || height < ts.Height)
                    return Fail(GdPictureStatus.AnchorNotFound);
                byte[] area = Pixels.Crop(p, left, top, width, height).Gray();

                // Coarse search on copies reduced so that the anchor is about 40 pixels across.
                int f = Math.Max(1, Math.Max(ts.Width, ts.Height) / 40);
                int sw = width / f, sh = height / f, tw = Math.Max(1, ts.Width / f), th = Math.Max(1, ts.Height / f);
                double[] sa = Reduce(area, width, height, f, sw, sh);
                double[] st = Reduce(tpl, ts.Width, ts.Height, f, tw, th);
                double best = double.MinValue; int bx = 0, by = 0;
                for (int y = 0; y + th <= sh; y++)
                    for (int x = 0; x + tw <= sw; x++)
                    {
                        double c = Ncc(sa, sw, x, y, st, tw, th);
                        if (c > best) { best = c; bx = x * f; by = y * f; }
                    }
                // Refinement at full size around the coarse match.
                double[] fa = area.Select(v => (double)v).ToArray();
                double[] ft = tpl.Select(v => (double)v).ToArray();
                int r = mode == OMRMode.FavorSpeed ? f : 2 * f;
                double fine = double.MinValue; int fx = bx, fy = by;
                for (int y = Math.Max(0, by - r); y <= Math.Min(height - ts.Height, by + r); y++)
                    for (int x = Math.Max(0, bx - r); x <= Math.Min(width - ts.Width, bx + r); x++)
                    {
                        double c = Ncc(fa, width, x, y, ft, ts.Width, ts.Height);
                        if (c > fine) { fine = c; fx = x; fy = y; }
                    }
                anchorLeft = left + fx;
                anchorTop = top + fy;
                anchorWidth = ts.Width;
                anchorHeight = ts.Height;
                accuracy = Math.Round(Math.Max(0, fine) * 100, 2);
                return Fail(GdPictureStatus.OK);
            }
            catch (Exception ex)
            {
                return Fail(ex);
            }
        }

        private static double[] Reduce(byte[] g, int w, int h, int f, int rw, int rh)
        {
            double[] r = new double[rw * rh];
            for (int y = 0; y < rh; y++)
                for (int x = 0; x < rw; x++)
                {
                    double s = 0; int n = 0;
                    for (int yy = y * f; yy < Math.Min(h, y * f + f); yy++)
                        for (int xx = x * f; xx < Math.Min(w, x * f + f); xx++) { s += g[yy * w + xx]; n++; }
                    r[y * rw + x] = n > 0 ? s / n : 0;
                }
            return r;
        }

        private static double Ncc(double[] img, int iw, int ox, int oy, double[] t, int tw, int th)
        {
            double si = 0, st = 0;
            int n = tw * th;
            for (int y = 0; y < th; y++)
                for (int x = 0; x < tw; x++) { si += img[(oy + y) * iw + ox + x]; st += t[y * tw + x]; }
            double mi = si / n, mt = st / n, sab = 0, saa = 0, sbb = 0;
            for (int y = 0; y < th; y++)
                for (int x = 0; x < tw; x++)
                {
                    double a = img[(oy + y) * iw + ox + x] - mi, b = t[y * tw + x] - mt;
                    sab += a * b; saa += a * a; sbb += b * b;
                }
            if (saa <= 0 || sbb <= 0) return saa <= 0 && sbb <= 0 && Math.Abs(mi - mt) < 8 ? 1 : 0;
            return sab / Math.Sqrt(saa * sbb);
        }

        #endregion
    }
}
