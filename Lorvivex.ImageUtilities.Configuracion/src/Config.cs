/*
 * Root configuration that bundles one object per processing stage (edge cleaning, image
 * preparation, pixel grouping and cropping), plus a list of known document sizes and the threshold
 * for matching them. The constructor creates every section with its own defaults, so a new Config
 * is usable without further setup, though the setters later accept null. Known sizes come from two
 * sources: a fixed default set that is rebuilt on every access, and a user-editable custom list.
 * TamañosConocidos merges the two.
 */
using System;
using System.Collections.Generic;
using System.Linq;


namespace Lorvivex.ImageUtilities.Configuracion
{
    [Serializable]
    public class Config
    {
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        List<TamañoConocido> _TamañosConocidosPersonalizados;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        float _UmbralIdentificarTamañoConocido;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        LimpiezaDeBordes _LimpiarBordes;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        PrepararImagen _PrepararImagen;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        AgruparPixels _HallarPuntosInteres;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        Recortar _Recortar;

        /// <summary>
        /// Union puts the defaults first and the custom entries after them. TamañoConocido does not
        /// override Equals, so duplicates are removed only by reference, and a custom entry with
        /// the same sides as a default still appears twice. If the custom list has been set to
        /// null, Union throws ArgumentNullException.
        /// </summary>
        public List<TamañoConocido> TamañosConocidos()
        {
            return TamañosConocidosPorDefecto.Union(TamañosConocidosPersonalizados).ToList();
        }

        /// <summary>
        /// Builds a new three-entry list on every read, so changes to the returned list or its
        /// items are lost. Persistent additions belong in TamañosConocidosPersonalizados.
        /// </summary>
        public List<TamañoConocido> TamañosConocidosPorDefecto
        {
            get
            {
                // The default values of these known sizes are based on the documents received from notaries
                return new List<TamañoConocido>()
                {
                    new TamañoConocido()
                    {
                        Descripcion = "Logos",
                        LadoLargoMm = 36,
                        LadoCortoMm = 36
                    },
                    new TamañoConocido()
                    {
                        Descripcion = "CuadroTexto",
                        LadoLargoMm = 122,
                        LadoCortoMm = 40
                    },
                    new TamañoConocido()
                    {
                        Descripcion = "LineaTexto",
                        LadoLargoMm = 20,
                        LadoCortoMm = 20
                    }
                };

            }
        }

        public List<TamañoConocido> TamañosConocidosPersonalizados
        {
            get
            {
                return _TamañosConocidosPersonalizados;
            }

            set
            {
                _TamañosConocidosPersonalizados = value;
            }
        }

        public float UmbralIdentificarTamañoConocido
        {
            get
            {
                return _UmbralIdentificarTamañoConocido;
            }

            set
            {
                _UmbralIdentificarTamañoConocido = value;
            }
        }

        public LimpiezaDeBordes LimpiarBordes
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

        public PrepararImagen PrepararImagen
        {
            get
            {
                return _PrepararImagen;
            }

            set
            {
                _PrepararImagen = value;
            }
        }

        public AgruparPixels HallarPuntosInteres
        {
            get
            {
                return _HallarPuntosInteres;
            }

            set
            {
                _HallarPuntosInteres = value;
            }
        }

        public Recortar Recortar
        {
            get
            {
                return _Recortar;
            }

            set
            {
                _Recortar = value;
            }
        }

        /// <summary>
        /// Sets every field through its property, so each section starts non-null with its own
        /// defaults.
        /// </summary>
        public Config()
        {
            TamañosConocidosPersonalizados = new List<TamañoConocido>();
            // The matching threshold defaults to 0.9f and, like every other setting, is stored
            // without checks.
            UmbralIdentificarTamañoConocido = 0.9f;
            LimpiarBordes = new LimpiezaDeBordes();
            PrepararImagen = new PrepararImagen();
            HallarPuntosInteres = new AgruparPixels();
            Recortar = new Recortar();
        }
    }
}
