/*
 * Settings for the cropping stage: whether quadrants run in parallel, a standard-deviation rule
 * for discarding outlier points, a cap on iterations and a corner tolerance in pixels. The
 * constructor sets each default through its property, and the setters store values without any
 * range checks.
 */
namespace Lorvivex.ImageUtilities.Configuracion
{
    [System.Serializable]
    public class Recortar
    {
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        bool _Paralelo;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        int _IntervaloConfianzaStdDev;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        float _UmbralStdDev;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        int _NumMaxIteracionesForzarRectangulo;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        int _ToleranciaPixelsEsquinas;

        public Recortar()
        {
            Paralelo = true; // If every PreparadaCuadrante1, 2, 3... is executed in parallel
            IntervaloConfianzaStdDev = 3; // [sigmas] Distancia en DesviacionEstandard o StdDev de un punto respecto el promedio a partir de la cual se considera que un punto ha de ser descartado
            // The int literal 1 converts to 1.0f. The property is a float, so fractional
            // thresholds such as 0.5f can be set.
            UmbralStdDev = 1; // [pixels]
            // Six is only an upper bound held here. A value of zero or less is stored as given.
            NumMaxIteracionesForzarRectangulo = 6;
            ToleranciaPixelsEsquinas = 40;
        }

        /// <summary>
        /// Si todas las cuadrantes aplican proceso en paralelo
        /// </summary>
        public bool Paralelo
        {
            get
            {
                return _Paralelo;
            }

            set
            {
                _Paralelo = value;
            }
        }

        /// <summary>
        /// Only whole sigmas fit, because the type is int, while the neighbouring UmbralStdDev is a
        /// float.
        /// </summary>
        public int IntervaloConfianzaStdDev
        {
            get
            {
                return _IntervaloConfianzaStdDev;
            }

            set
            {
                _IntervaloConfianzaStdDev = value;
            }
        }

        public float UmbralStdDev
        {
            get
            {
                return _UmbralStdDev;
            }

            set
            {
                _UmbralStdDev = value;
            }
        }

        public int NumMaxIteracionesForzarRectangulo
        {
            get
            {
                return _NumMaxIteracionesForzarRectangulo;
            }

            set
            {
                _NumMaxIteracionesForzarRectangulo = value;
            }
        }

        public int ToleranciaPixelsEsquinas
        {
            get
            {
                return _ToleranciaPixelsEsquinas;
            }

            set
            {
                // Stored as an int pixel count with no lower bound, so negative tolerances are
                // accepted.
                _ToleranciaPixelsEsquinas = value;
            }
        }
    }
}
