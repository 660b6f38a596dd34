/*
 * Holds the tunable parameters for grouping pixels into points of interest, as get/set pairs over
 * private backing fields that the constructor fills with defaults. Every setter stores its value
 * unchanged, with no range or consistency check. Code that reads these values must therefore cope
 * with zero, negative or mutually inconsistent settings. The class is marked serializable, so its
 * private fields, not the properties, are what a field-based serializer persists, and renaming a
 * field changes the serialized form.
 */
namespace Lorvivex.ImageUtilities.Configuracion
{
    [System.Serializable]
    public class AgruparPixels
    {
        /// <summary>
        /// Backing fields are hidden from the debugger, so only the public properties show when an
        /// instance is inspected.
        /// </summary>
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        int _SeparacionPixelsBmpEntrada;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        int _SeparacionMinimaPixelsBmpPreparado;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        int _UmbralPuntosBmpEntrada;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        int _UmbralMinimoPuntosBmpPreparado;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        int _LongitudMinima1EntrePixelsGrupo;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        int _LongitudMinima2EntrePixelsGrupo;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        bool _AgruparPequeños;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        float _DistanciaMaxAgruparCm;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        float _FactorPenalizacionExcesoTamaño;

        /// <summary>
        /// Defaults are assigned through the properties rather than the fields, so any logic later
        /// added to a setter also runs here.
        /// </summary>
        public AgruparPixels()
        {
            // Default values that shine to locate interest points in image
            SeparacionPixelsBmpEntrada = 10;
            // The minimum separation for the prepared bitmap starts at 2, well below the
            // separation of 10 used for the input bitmap.
            SeparacionMinimaPixelsBmpPreparado = 2;
            UmbralPuntosBmpEntrada = 600; // En principio con un determinado valor de SeparacionPixelsBmpEntrada
            UmbralMinimoPuntosBmpPreparado = 0; // This is zero by default since we want first locate some point interest
            // even if they are quite isolated (we reason from the premise image has noise and the denoising has been applied)
            LongitudMinima1EntrePixelsGrupo = 3;
            LongitudMinima2EntrePixelsGrupo = 18;
            // Off by default. The flag is only stored here, and nothing in this class ties it to
            // the distance and penalty values that follow.
            AgruparPequeños = false;
            DistanciaMaxAgruparCm = 1.5f;
            // The penalty factor defaults to 4.0f. Like the other float settings, it accepts any
            // value, including zero or a negative number.
            FactorPenalizacionExcesoTamaño = 4.0f;
        }

        public int SeparacionPixelsBmpEntrada
        {
            get
            {
                return _SeparacionPixelsBmpEntrada;
            }

            set
            {
                // Stores the value without validation, so a separation of zero or less is
                // accepted.
                _SeparacionPixelsBmpEntrada = value;
            }
        }

        public int SeparacionMinimaPixelsBmpPreparado
        {
            get
            {
                return _SeparacionMinimaPixelsBmpPreparado;
            }

            set
            {
                _SeparacionMinimaPixelsBmpPreparado = value;
            }
        }

        public int UmbralPuntosBmpEntrada
        {
            get
            {
                return _UmbralPuntosBmpEntrada;
            }

            set
            {
                _UmbralPuntosBmpEntrada = value;
            }
        }

        public int UmbralMinimoPuntosBmpPreparado
        {
            get
            {
                return _UmbralMinimoPuntosBmpPreparado;
            }

            set
            {
                _UmbralMinimoPuntosBmpPreparado = value;
            }
        }

        public int LongitudMinima1EntrePixelsGrupo
        {
            get
            {
                return _LongitudMinima1EntrePixelsGrupo;
            }

            set
            {
                _LongitudMinima1EntrePixelsGrupo = value;
            }
        }

        public int LongitudMinima2EntrePixelsGrupo
        {
            get
            {
                return _LongitudMinima2EntrePixelsGrupo;
            }

            set
            {
                _LongitudMinima2EntrePixelsGrupo = value;
            }
        }

        public bool AgruparPequeños
        {
            get
            {
                return _AgruparPequeños;
            }

            set
            {
                _AgruparPequeños = value;
            }
        }

        public float DistanciaMaxAgruparCm
        {
            get
            {
                return _DistanciaMaxAgruparCm;
            }

            set
            {
                _DistanciaMaxAgruparCm = value;
            }
        }

        public float FactorPenalizacionExcesoTamaño
        {
            get
            {
                return _FactorPenalizacionExcesoTamaño;
            }

            set
            {
                _FactorPenalizacionExcesoTamaño = value;
            }
        }
    }
}
