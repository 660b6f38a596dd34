/*
 * Settings for preparing an image before analysis: whether to clean edges, a threshold, an
 * optional pre-filter chosen from a fixed enum, and the resolution of the prepared image. The
 * filter options are also exposed as a list of names, so a caller can offer them as strings
 * without referencing the enum.
 */
using System;
using System.Collections.Generic;
using System.Linq;


namespace Lorvivex.ImageUtilities.Configuracion
{
    [Serializable]
    public class PrepararImagen
    {
        /// <summary>
        /// Ninguno is declared first and so has the value zero, which is also what an unset field
        /// of this type holds.
        /// </summary>
        public enum FiltroPrevioEnum
        {
            Ninguno,
            Mean,
            Median,
            Edges,
            Sharpen,
            HistogramEqualization
        }

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        bool _LimpiarBordes;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        int _Threshold;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        FiltroPrevioEnum _FiltroPrevio;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        int _DpiImagenPreparada;

        public PrepararImagen()
        {
            LimpiarBordes = false;
            Threshold = 225;
            FiltroPrevio = FiltroPrevioEnum.Ninguno;
            DpiImagenPreparada = 96;
        }

        /// <summary>
        /// Si es verdadero se empezará a limpiar la imagen preparada eliminando banda negra pegada a los bordes
        /// </summary>
        public bool LimpiarBordes
        {
            get
            {
                return _LimpiarBordes;
            }

            set
            {
                _LimpiarBordes = value;
            }
        }

        public int Threshold
        {
            get
            {
                return _Threshold;
            }

            set
            {
                _Threshold = value;
            }
        }

        /// <summary>
        /// Computed on each read and not backed by a field, so a field-based serializer persists
        /// nothing for it.
        /// </summary>
        public List<String> PosiblesValoresFiltroPrevio
        {
            get
            {
                return DevolverPosiblesValoresFiltroPrevio();
            }
        }

        public FiltroPrevioEnum FiltroPrevio
        {
            get
            {
                return _FiltroPrevio;
            }

            set
            {
                _FiltroPrevio = value;
            }
        }

        public int DpiImagenPreparada
        {
            get
            {
                return _DpiImagenPreparada;
            }

            set
            {
                _DpiImagenPreparada = value;
            }
        }

        /// <summary>
        /// Enum.GetNames orders names by underlying value, which here matches declaration order. It
        /// gives six names, starting with Ninguno.
        /// </summary>
        public static List<String> DevolverPosiblesValoresFiltroPrevio()
        {
            return Enum.GetNames(typeof(FiltroPrevioEnum)).ToList();
        }
    }
}
