// Stand-in for the barcode readers of GdPictureImaging (GdPicture.NET 9 imaging SDK): the 1D
// reader (and the QR code that 013 asks for in the same mask) and the PDF417 reader, handed to
// the NuGet package ZXing.Net. Only the region of interest is read when one is set; the
// positions reported are relative to it. Results are numbered from 1.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using ZXing;
using ZXing.Common;

namespace GdPicture9
{
    public partial class GdPictureImaging
    {
        private sealed class FoundBarcode
        {
            public string Value;
            public Barcode1DReaderType Type;
            public Rectangle Box;
        }

        private readonly List<FoundBarcode> _barcodes1D = new List<FoundBarcode>();
        private readonly List<FoundBarcode> _barcodesPdf417 = new List<FoundBarcode>();

        private static readonly Dictionary<Barcode1DReaderType, BarcodeFormat> Formats1D = new Dictionary<Barcode1DReaderType, BarcodeFormat>
        {
            { Barcode1DReaderType.Barcode1DReaderEAN13, BarcodeFormat.EAN_13 },
            { Barcode1DReaderType.Barcode1DReaderEAN8, BarcodeFormat.EAN_8 },
            { Barcode1DReaderType.Barcode1DReaderUPCA, BarcodeFormat.UPC_A },
            { Barcode1DReaderType.Barcode1DReaderUPCE, BarcodeFormat.UPC_E },
            { Barcode1DReaderType.Barcode1DReaderCode39, BarcodeFormat.CODE_39 },
            { Barcode1DReaderType.Barcode1DReaderInterleaved2of5, BarcodeFormat.ITF },
            { Barcode1DReaderType.BarcodeITF, BarcodeFormat.ITF },
            { Barcode1DReaderType.Barcode1DReaderCodabar, BarcodeFormat.CODABAR },
            { Barcode1DReaderType.Barcode1DReaderCode128, BarcodeFormat.CODE_128 },
            { Barcode1DReaderType.Barcode1DReaderCODE93, BarcodeFormat.CODE_93 },
            { Barcode1DReaderType.BarcodeQRCode, BarcodeFormat.QR_CODE }
        };

        /// <summary>
        /// Reads the barcodes of the asked types (a mask; none means all). With tryInverted the
        /// light-on-dark codes are read too. scanStep is kept for the callers; ZXing scans the rows itself.
        /// </summary>
        public GdPictureStatus Barcode1DReaderDoScan(int imageId, Barcode1DReaderScanMode scanMode, Barcode1DReaderType barcodeTypes,
                                                    bool tryInverted = false, int scanStep = 1)
        {
            _barcodes1D.Clear();
            ImageEntry e = Entry(imageId);
            if (e == null) return _stat;
            try
            {
                List<BarcodeFormat> formats = Formats1D.Where(kv => barcodeTypes == Barcode1DReaderType.BarcodeNONE || (barcodeTypes & kv.Key) != 0)
                                                       .Select(kv => kv.Value).Distinct().ToList();
                Rectangle area;
                Pix p = ReadRoi(e, out area);
                foreach (Result r in Decode(p, formats, scanMode == Barcode1DReaderScanMode.BestQuality, tryInverted))
                {
                    FoundBarcode f = new FoundBarcode { Value = r.Text, Type = TypeOf(r.BarcodeFormat, barcodeTypes), Box = Box(p, r) };
                    if (!_barcodes1D.Any(b => b.Value == f.Value && b.Box.IntersectsWith(f.Box))) _barcodes1D.Add(f);
                }
                return Fail(GdPictureStatus.OK);
            }
            catch (Exception ex)
            {
                return Fail(ex);
            }
        }

        public int Barcode1DReaderGetBarcodeCount()
        {
            return _barcodes1D.Count;
        }

        public string Barcode1DReaderGetBarcodeValue(int barcodeNo)
        {
            FoundBarcode f = Found(_barcodes1D, barcodeNo);
            return f == null ? "" : f.Value;
        }

        public Barcode1DReaderType Barcode1DReaderGetBarcodeType(int barcodeNo)
        {
            FoundBarcode f = Found(_barcodes1D, barcodeNo);
            return f == null ? Barcode1DReaderType.BarcodeNONE : f.Type;
        }

        /// <summary>Left of the barcode (its top-left corner is point 1).</summary>
        public int Barcode1DReaderGetBarcodeX1(int barcodeNo)
        {
            FoundBarcode f = Found(_barcodes1D, barcodeNo);
            return f == null ? 0 : f.Box.Left;
        }

        public int Barcode1DReaderGetBarcodeY1(int barcodeNo)
        {
            FoundBarcode f = Found(_barcodes1D, barcodeNo);
            return f == null ? 0 : f.Box.Top;
        }

        /// <summary>Right of the barcode (its bottom-right corner is point 3).</summary>
        public int Barcode1DReaderGetBarcodeX3(int barcodeNo)
        {
            FoundBarcode f = Found(_barcodes1D, barcodeNo);
            return f == null ? 0 : f.Box.Right;
        }

        public int Barcode1DReaderGetBarcodeY3(int barcodeNo)
        {
            FoundBarcode f = Found(_barcodes1D, barcodeNo);
            return f == null ? 0 : f.Box.Bottom;
        }

        /// <summary>Reads the PDF417 codes of the image (its region of interest when one is set).</summary>
        public GdPictureStatus BarcodePDF417ReaderDoScan(int imageId, BarcodePDF417ReaderScanMode scanMode, int expectedCount = 0)
        {
            _barcodesPdf417.Clear();
            ImageEntry e = Entry(imageId);
            if (e == null) return _stat;
            try
            {
                Rectangle area;
                Pix p = ReadRoi(e, out area);
                foreach (Result r in Decode(p, new List<BarcodeFormat> { BarcodeFormat.PDF_417 }, scanMode == BarcodePDF417ReaderScanMode.BestQuality, true))
                {
                    _barcodesPdf417.Add(new FoundBarcode { Value = r.Text, Box = Box(p, r) });
                    if (expectedCount > 0 && _barcodesPdf417.Count >= expectedCount) break;
                }
                return Fail(GdPictureStatus.OK);
            }
            catch (Exception ex)
            {
                return Fail(ex);
            }
        }

        public int BarcodePDF417ReaderGetBarcodeCount()
        {
            return _barcodesPdf417.Count;
        }

        public string BarcodePDF417ReaderGetBarcodeValue(int barcodeNo)
        {
            FoundBarcode f = Found(_barcodesPdf417, barcodeNo);
            return f == null ? "" : f.Value;
        }

        public GdPictureStatus BarcodePDF417ReaderClear()
        {
            _barcodesPdf417.Clear();
            return Fail(GdPictureStatus.OK);
        }

        private FoundBarcode Found(List<FoundBarcode> list, int barcodeNo)
        {
            if (barcodeNo < 1 || barcodeNo > list.Count)
            {
                Fail(GdPictureStatus.InvalidParameter);
                return null;
            }
            Fail(GdPictureStatus.OK);
            return list[barcodeNo - 1];
        }

        private static Result[] Decode(Pix p, List<BarcodeFormat> formats, bool tryHarder, bool tryInverted)
        {
            BarcodeReaderGeneric reader = new BarcodeReaderGeneric
            {
                AutoRotate = true,
                Options = new DecodingOptions
                {
                    PossibleFormats = formats,
                    TryHarder = tryHarder,
                    TryInverted = tryInverted
                }
            };
            RGBLuminanceSource source = new RGBLuminanceSource(p.D, p.W, p.H, RGBLuminanceSource.BitmapFormat.BGRA32);
            Result[] results = reader.DecodeMultiple(source);
            return results ?? new Result[0];
        }

        private static Barcode1DReaderType TypeOf(BarcodeFormat format, Barcode1DReaderType asked)
        {
            Barcode1DReaderType fallback = Barcode1DReaderType.BarcodeNONE;
            foreach (var kv in Formats1D)
            {
                if (kv.Value != format) continue;
                if ((asked & kv.Key) != 0) return kv.Key;
                if (fallback == Barcode1DReaderType.BarcodeNONE) fallback = kv.Key;
            }
            return fallback;
        }

        /// <summary>
        /// The box of a read code. ZXing gives a 1D code only the ends of the row it read: the box
        /// is then grown up and down while the rows still show the same bars.
        /// </summary>
        private static Rectangle Box(Pix p, Result r)
        {
            ResultPoint[] pts = (r.ResultPoints ?? new ResultPoint[0]).Where(x => x != null).ToArray();
            if (pts.Length == 0) return Rectangle.Empty;
            int x0 = (int)Math.Floor(pts.Min(q => q.X)), x1 = (int)Math.Ceiling(pts.Max(q => q.X));
            int y0 = (int)Math.Floor(pts.Min(q => q.Y)), y1 = (int)Math.Ceiling(pts.Max(q => q.Y));
            x0 = Math.Max(0, x0); y0 = Math.Max(0, y0); x1 = Math.Min(p.W - 1, x1); y1 = Math.Min(p.H - 1, y1);
            bool oneD = (r.BarcodeFormat & (BarcodeFormat.QR_CODE | BarcodeFormat.PDF_417 | BarcodeFormat.DATA_MATRIX | BarcodeFormat.AZTEC)) == 0;
            if (oneD && y1 - y0 < 3 && x1 > x0)
            {
                int row = (y0 + y1) / 2;
                // The points are inside the start and stop patterns: widen to the outer bars,
                // which end where a light gap wider than any gap inside a code begins.
                byte[] line = new byte[p.W];
                for (int x = 0; x < p.W; x++) line[x] = p.Lum(x, row);
                int t0 = Pixels.Otsu(line.Skip(x0).Take(x1 - x0 + 1).ToArray());
                int gap = Math.Max(6, (x1 - x0) / 15);
                Func<int, int, int> outer = (from, dir) =>
                {
                    int last = from, light = 0;
                    for (int x = from; x >= 0 && x < p.W && light < gap; x += dir)
                    {
                        if (line[x] < t0) { last = x; light = 0; } else light++;
                    }
                    return last;
                };
                x0 = outer(x0, -1);
                x1 = outer(x1, 1);
                int l0 = x0, l1 = x1;
                Func<int, bool[]> bars = y =>
                {
                    bool[] b = new bool[l1 - l0 + 1];
                    for (int x = l0; x <= l1; x++) b[x - l0] = p.Lum(x, y) < t0;
                    return b;
                };
                bool[] reference = bars(row);
                Func<int, bool> same = y =>
                {
                    bool[] b = bars(y);
                    int eq = 0;
                    for (int i = 0; i < b.Length; i++) if (b[i] == reference[i]) eq++;
                    return eq >= 0.9 * b.Length;
                };
                y0 = row; y1 = row;
                while (y0 > 0 && same(y0 - 1)) y0--;
                while (y1 < p.H - 1 && same(y1 + 1)) y1++;
            }
            return Rectangle.FromLTRB(x0, y0, x1 + 1, y1 + 1);
        }
    }
}
