namespace Lorvivex.ImageUtilities.Configuracion
{
    /// <summary>
    /// Settings for removing dark bands along the image borders. Two of the values are fractions
    /// and two are pixel counts.
    /// </summary>
    [System.Serializable]
    public class LimpiezaDeBordes
    {
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        float _CoefMinLuminosidadParaBlanco;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        int _AnchoBandaNegraPegadaBorde;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        int _LongitudSegmentoBlancoInterior;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        float _CoefUmbralSimilitud;

        public LimpiezaDeBordes()
        {
            // This is a fraction of maximum luminosity. For 8-bit channels (max 255), 0.97 means a
            // pixel needs luminosity of about 247 or more to count as white.
            CoefMinLuminosidadParaBlanco = 0.97f; // [percentage of maximum] Percent of maximum luminosity above from which a pixel is considered as white is is used to clean margins
            // This is measured in pixels of the image being cleaned, so the same value covers less
            // of the page on higher-resolution scans.
            AnchoBandaNegraPegadaBorde = 30; // [pixels] Number of pixels (of a side) that we ensure there are no black pixels pressed against the border
            // The interior must contain a horizontal white run longer than 80 pixels. This length
            // is not scaled by dpi.
            LongitudSegmentoBlancoInterior = 80; // [pixels] Ha de haber al menos un segmento horizontal Blanco en el interior de longitud mayor a esta
            // This is a fraction, not a pixel count. The setter stores any float, including values
            // outside 0..1.
            CoefUmbralSimilitud = 0.9f; // [percentage of difference] To consider that two pixels have a different luminosity we demand they differ this percentage at least
        }

        public float CoefMinLuminosidadParaBlanco
        {
            get
            {
                return _CoefMinLuminosidadParaBlanco;
            }

            set
            {
                _CoefMinLuminosidadParaBlanco = value;
            }
        }

        public int AnchoBandaNegraPegadaBorde
        {
            get
            {
                return _AnchoBandaNegraPegadaBorde;
            }

            set
            {
                _AnchoBandaNegraPegadaBorde = value;
            }
        }

        public int LongitudSegmentoBlancoInterior
        {
            get
            {
                return _LongitudSegmentoBlancoInterior;
            }

            set
            {
                _LongitudSegmentoBlancoInterior = value;
            }
        }

        public float CoefUmbralSimilitud
        {
            get
            {
                return _CoefUmbralSimilitud;
            }

            set
            {
                _CoefUmbralSimilitud = value;
            }
        }
    }
}
