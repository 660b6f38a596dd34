// Part of the stand-in for the GdPicture.NET 9 imaging SDK: writes TIFF files through the NuGet
// package BitMiracle.LibTiff.NET, since this machine's System.Drawing (libgdiplus) writes no
// black-and-white or grey TIFF and no CCITT compression.
using System;
using System.Drawing;
using BitMiracle.LibTiff.Classic;

namespace GdPicture9
{
    internal static class TiffWriter
    {
        private sealed class Quiet : TiffErrorHandler
        {
            public override void WarningHandler(Tiff tif, string method, string format, params object[] args) { }
            public override void WarningHandlerExt(Tiff tif, object clientData, string method, string format, params object[] args) { }
        }

        static TiffWriter()
        {
            Tiff.SetErrorHandler(new Quiet());
        }

        public static GdPictureStatus Save(Bitmap b, string path, TiffCompression compression, int jpegQuality)
        {
            PixKind kind = Pixels.KindOf(b);
            Pix p = Pixels.Read(b);
            bool bw = kind == PixKind.Bitonal1 || IsBlackAndWhite(p);
            Compression c;
            switch (compression)
            {
                case TiffCompression.TiffCompressionNONE: c = Compression.NONE; break;
                case TiffCompression.TiffCompressionLZW: c = Compression.LZW; break;
                case TiffCompression.TiffCompressionRLE: c = Compression.PACKBITS; break;
                case TiffCompression.TiffCompressionCCITT3: c = Compression.CCITTFAX3; break;
                case TiffCompression.TiffCompressionCCITT4: c = Compression.CCITTFAX4; break;
                case TiffCompression.TiffCompressionJPEG: c = bw ? Compression.LZW : Compression.JPEG; break;
                default: c = bw ? Compression.CCITTFAX4 : Compression.LZW; break;
            }
            if ((c == Compression.CCITTFAX3 || c == Compression.CCITTFAX4) && !bw) return GdPictureStatus.InvalidParameter;

            using (Tiff t = Tiff.Open(path, "w"))
            {
                if (t == null) return GdPictureStatus.GenericError;
                int spp = bw || kind == PixKind.Gray8 ? 1 : 3;
                t.SetField(TiffTag.IMAGEWIDTH, p.W);
                t.SetField(TiffTag.IMAGELENGTH, p.H);
                t.SetField(TiffTag.SAMPLESPERPIXEL, spp);
                t.SetField(TiffTag.BITSPERSAMPLE, bw ? 1 : 8);
                t.SetField(TiffTag.PHOTOMETRIC, bw ? Photometric.MINISWHITE : spp == 1 ? Photometric.MINISBLACK : Photometric.RGB);
                t.SetField(TiffTag.PLANARCONFIG, PlanarConfig.CONTIG);
                t.SetField(TiffTag.COMPRESSION, c);
                if (c == Compression.JPEG) t.SetField(TiffTag.JPEGQUALITY, Math.Max(1, Math.Min(100, jpegQuality <= 0 ? 75 : jpegQuality)));
                t.SetField(TiffTag.ROWSPERSTRIP, c == Compression.JPEG ? 16 : p.H);
                t.SetField(TiffTag.XRESOLUTION, (double)(p.DpiX > 0 ? p.DpiX : 96));
                t.SetField(TiffTag.YRESOLUTION, (double)(p.DpiY > 0 ? p.DpiY : 96));
                t.SetField(TiffTag.RESOLUTIONUNIT, ResUnit.INCH);
                byte[] row = new byte[bw ? (p.W + 7) / 8 : p.W * spp];
                for (int y = 0; y < p.H; y++)
                {
                    Array.Clear(row, 0, row.Length);
                    for (int x = 0, o = y * p.W * 4; x < p.W; x++, o += 4)
                    {
                        if (bw)
                        {
                            int l = (p.D[o] * 29 + p.D[o + 1] * 150 + p.D[o + 2] * 77) >> 8;
                            if (l < 128) row[x >> 3] |= (byte)(0x80 >> (x & 7));
                        }
                        else if (spp == 1) row[x] = (byte)((p.D[o] * 29 + p.D[o + 1] * 150 + p.D[o + 2] * 77) >> 8);
                        else
                        {
                            row[x * 3] = p.D[o + 2]; row[x * 3 + 1] = p.D[o + 1]; row[x * 3 + 2] = p.D[o];
                        }
                    }
                    if (!t.WriteScanline(row, y)) return GdPictureStatus.GenericError;
                }
                t.WriteDirectory();
            }
            return GdPictureStatus.OK;
        }

        private static bool IsBlackAndWhite(Pix p)
        {
            for (int i = 0; i < p.D.Length; i += 4)
            {
                byte v = p.D[i];
                if ((v != 0 && v != 255) || p.D[i + 1] != v || p.D[i + 2] != v) return false;
            }
            return true;
        }
    }
}
