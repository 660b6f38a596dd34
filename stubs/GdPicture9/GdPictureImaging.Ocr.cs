// Stand-in for the Tesseract OCR members of GdPictureImaging (GdPicture.NET 9 imaging SDK).
// The recognition is handed to Debian's `tesseract` program (packages tesseract-ocr,
// tesseract-ocr-spa, tesseract-ocr-osd) with the caller's language, dictionary folder
// (--tessdata-dir), character whitelist (tessedit_char_whitelist) and the page segmentation
// that the OCR context stands for. Only the region of interest is read when one is set.
// The minimum/maximum character height and minimum character width drop the words whose
// boxes (tesseract's TSV output) fall outside them. Tesseract makes its own passes, so the pass count is only kept.
// Status 801: the dictionary folder or the language's .traineddata is missing; 802: the
// tesseract program failed or could not be started.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;

namespace GdPicture9
{
    public partial class GdPictureImaging
    {
        private OCRContext _ocrContext = OCRContext.OCRContextGlobalImage;
        private int _ocrPassCount = 1;
        private int _ocrMinCharHeight, _ocrMaxCharHeight, _ocrMinCharWidth;

        public GdPictureStatus OCRTesseractReinit()
        {
            _ocrContext = OCRContext.OCRContextGlobalImage;
            _ocrPassCount = 1;
            _ocrMinCharHeight = _ocrMaxCharHeight = _ocrMinCharWidth = 0;
            return Fail(GdPictureStatus.OK);
        }

        public GdPictureStatus OCRTesseractClear()
        {
            return OCRTesseractReinit();
        }

        public GdPictureStatus OCRTesseractSetPassCount(int passCount)
        {
            _ocrPassCount = Math.Max(1, passCount);
            return Fail(GdPictureStatus.OK);
        }

        public GdPictureStatus OCRTesseractSetOCRContext(OCRContext context)
        {
            _ocrContext = context;
            return Fail(GdPictureStatus.OK);
        }

        public GdPictureStatus OCRTesseractSetMinCharHeight(int pixels)
        {
            _ocrMinCharHeight = Math.Max(0, pixels);
            return Fail(GdPictureStatus.OK);
        }

        public GdPictureStatus OCRTesseractSetMaxCharHeight(int pixels)
        {
            _ocrMaxCharHeight = Math.Max(0, pixels);
            return Fail(GdPictureStatus.OK);
        }

        public GdPictureStatus OCRTesseractSetMinCharWidth(int pixels)
        {
            _ocrMinCharWidth = Math.Max(0, pixels);
            return Fail(GdPictureStatus.OK);
        }

        /// <summary>
        /// Reads the text of the image (its region of interest when one is set). Lines are
        /// separated by CR LF. An empty string and a status other than OK on failure.
        /// </summary>
        public string OCRTesseractDoOCR(int imageId, string dictionary, string dictionaryPath, string charWhiteList)
        {
            ImageEntry e = Entry(imageId);
            if (e == null) return "";
            string tessdata;
            if (!FindTessdata(dictionary, dictionaryPath, out tessdata))
            {
                Fail(GdPictureStatus.OCRDictionaryNotFound);
                return "";
            }
            string dir = null;
            try
            {
                dir = TempFolder();
                Rectangle area;
                Pix p = ReadRoi(e, out area);
                string png = Path.Combine(dir, "page.png");
                using (Bitmap b = Pixels.Write(p, PixKind.Color24)) b.Save(png, ImageFormat.Png);

                string config = Path.Combine(dir, "gdpicture.config");
                string whitelist = (charWhiteList ?? "").Replace(" ", "").Replace("\t", "").Replace("\r", "").Replace("\n", "");
                StringBuilder cfg = new StringBuilder();
                if (whitelist.Length > 0) cfg.Append("tessedit_char_whitelist ").Append(whitelist).Append('\n');
                cfg.Append("tessedit_create_tsv 1\n");
                File.WriteAllText(config, cfg.ToString(), new UTF8Encoding(false));

                List<string> args = new List<string> { png, "stdout", "-l", dictionary ?? "eng", "--psm", PageSegmentation(_ocrContext).ToString(CultureInfo.InvariantCulture) };
                if (p.DpiX >= 70) { args.Add("--dpi"); args.Add(((int)Math.Round(p.DpiX)).ToString(CultureInfo.InvariantCulture)); }
                if (tessdata != null) { args.Insert(2, "--tessdata-dir"); args.Insert(3, tessdata); }
                args.Add(config);

                string output, error;
                int code = RunTesseract(args, out output, out error);
                if (code != 0)
                {
                    Fail(GdPictureStatus.OCREngineError);
                    return "";
                }
                Fail(GdPictureStatus.OK);
                return TextFromTsv(output);
            }
            catch (Exception)
            {
                Fail(GdPictureStatus.OCREngineError);
                return "";
            }
            finally
            {
                DeleteFolder(dir);
            }
        }

        /// <summary>
        /// Orientation of the text in degrees (0, 90, 180 or 270) by tesseract's orientation
        /// detection. The attempt (1 to 4) enlarges the image by half its size more each time,
        /// since the detection needs letters big enough.
        /// </summary>
        public int OCRTesseractGetOrientation(int imageId, string dictionary, string dictionaryPath, int attempt = 1)
        {
            ImageEntry e = Entry(imageId);
            if (e == null) return 0;
            string tessdata;
            if (!FindTessdata("osd", dictionaryPath, out tessdata) && !FindTessdata("osd", null, out tessdata))
            {
                Fail(GdPictureStatus.OCRDictionaryNotFound);
                return 0;
            }
            string dir = null;
            try
            {
                dir = TempFolder();
                Rectangle area;
                Pix p = ReadRoi(e, out area);
                double scale = 1 + 0.5 * Math.Max(0, attempt - 1);
                string png = Path.Combine(dir, "page.png");
                using (Bitmap b = Pixels.Write(p, PixKind.Color24))
                using (Bitmap s = scale > 1 ? Resized(b, (int)(b.Width * scale), (int)(b.Height * scale), System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic) : (Bitmap)b.Clone())
                    s.Save(png, ImageFormat.Png);
                List<string> args = new List<string> { png, "stdout", "--psm", "0" };
                if (tessdata != null) { args.Insert(2, "--tessdata-dir"); args.Insert(3, tessdata); }
                string output, error;
                int code = RunTesseract(args, out output, out error);
                string all = output + "\n" + error;
                foreach (string line in all.Split('\n'))
                {
                    if (!line.StartsWith("Orientation in degrees:", StringComparison.Ordinal)) continue;
                    int deg;
                    if (int.TryParse(line.Substring(line.IndexOf(':') + 1).Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, out deg))
                    {
                        Fail(GdPictureStatus.OK);
                        return deg;
                    }
                }
                // Too little text to tell: reported as upright.
                Fail(code == 0 || all.Contains("Too few characters") ? GdPictureStatus.OK : GdPictureStatus.OCREngineError);
                return 0;
            }
            catch (Exception)
            {
                Fail(GdPictureStatus.OCREngineError);
                return 0;
            }
            finally
            {
                DeleteFolder(dir);
            }
        }

        private static int PageSegmentation(OCRContext context)
        {
            switch (context)
            {
                case OCRContext.OCRContextDocument: return 4;   // one column of text of varying sizes
                case OCRContext.OCRContextSingleLine: return 7; // a single line
                case OCRContext.OCRText: return 6;              // one uniform block of text
                case OCRContext.OCRNumericSequence: return 7;   // a single line (of figures)
                default: return 3;                              // the whole image, segmented automatically
            }
        }

        /// <summary>
        /// The folder holding the language files: the caller's folder (or its tessdata
        /// subfolder); with no folder given, tesseract's own. False when a language is missing.
        /// </summary>
        private static bool FindTessdata(string languages, string dictionaryPath, out string tessdata)
        {
            tessdata = null;
            string[] langs = (string.IsNullOrEmpty(languages) ? "eng" : languages).Split('+');
            if (string.IsNullOrEmpty(dictionaryPath))
                return true;
            string dir = PathHelper.Resolve(dictionaryPath.TrimEnd('\\', '/'));
            foreach (string candidate in new[] { dir, Path.Combine(dir ?? "", "tessdata") })
            {
                if (!Directory.Exists(candidate)) continue;
                if (langs.All(l => File.Exists(Path.Combine(candidate, l + ".traineddata"))))
                {
                    tessdata = candidate;
                    return true;
                }
            }
            return false;
        }

        private static int RunTesseract(List<string> args, out string output, out string error)
        {
            ProcessStartInfo psi = new ProcessStartInfo("tesseract", string.Join(" ", args.Select(Quote)))
            {
                UseShellExecute = false,
                RedirectStandardOutput = true,
                RedirectStandardError = true,
                CreateNoWindow = true,
                StandardOutputEncoding = Encoding.UTF8,
                StandardErrorEncoding = Encoding.UTF8
            };
            psi.EnvironmentVariables["OMP_THREAD_LIMIT"] = "1";
            using (Process pr = Process.Start(psi))
            {
                var err = pr.StandardError.ReadToEndAsync();
                output = pr.StandardOutput.ReadToEnd();
                pr.WaitForExit();
                error = err.Result;
                return pr.ExitCode;
            }
        }

        private static string Quote(string a)
        {
            if (a.Length > 0 && a.IndexOfAny(new[] { ' ', '"', '\t', '\'' }) < 0) return a;
            return "\"" + a.Replace("\\", "\\\\").Replace("\"", "\\\"") + "\"";
        }

        /// <summary>Rebuilds the lines from tesseract's word boxes, dropping words outside the size limits.</summary>
        private string TextFromTsv(string tsv)
        {
            var lines = new List<KeyValuePair<string, List<string>>>();
            string lastKey = null;
            foreach (string raw in tsv.Split('\n'))
            {
                string[] f = raw.TrimEnd('\r').Split('\t');
                if (f.Length < 12 || f[0] != "5") continue;
                string text = f[11];
                if (text.Trim().Length == 0) continue;
                int width = Int(f[8]), height = Int(f[9]);
                if (_ocrMinCharHeight > 0 && height < _ocrMinCharHeight) continue;
                // A word's box spans ascenders and descenders together: up to 30 % over the
                // highest character allowed.
                if (_ocrMaxCharHeight > 0 && height > _ocrMaxCharHeight * 1.3) continue;
                if (_ocrMinCharWidth > 0 && width < _ocrMinCharWidth * text.Length) continue;
                string key = f[2] + "." + f[3] + "." + f[4];
                if (key != lastKey)
                {
                    lines.Add(new KeyValuePair<string, List<string>>(key, new List<string>()));
                    lastKey = key;
                }
                lines[lines.Count - 1].Value.Add(text);
            }
            return string.Join("\r\n", lines.Select(l => string.Join(" ", l.Value)));
        }

        private static int Int(string s)
        {
            int v;
            return int.TryParse(s, NumberStyles.Integer, CultureInfo.InvariantCulture, out v) ? v : 0;
        }

        internal static string TempFolder()
        {
            string dir = Path.Combine(Path.GetTempPath(), "gdpicture9-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            return dir;
        }

        internal static void DeleteFolder(string dir)
        {
            try
            {
                if (dir != null && Directory.Exists(dir)) Directory.Delete(dir, true);
            }
            catch (Exception) { }
        }
    }
}
