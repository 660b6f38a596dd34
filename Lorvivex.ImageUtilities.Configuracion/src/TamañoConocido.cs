/*
 * Describes a named rectangular size by its long and short sides in millimetres, with a derived
 * area and a readable text form. Instances are mutable, and equality is by reference.
 */
using System;
using Microsoft.VisualBasic.CompilerServices;


namespace Lorvivex.ImageUtilities.Configuracion
{
    [Serializable]
    public class TamañoConocido
    {
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        string _Descripcion;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        int _LadoLargoMm;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        int _LadoCortoMm;

        public TamañoConocido()
        {
            Descripcion = "";
            LadoLargoMm = 0;
            LadoCortoMm = 0;
        }

        public string Descripcion
        {
            get
            {
                return _Descripcion;
            }

            set
            {
                _Descripcion = value;
            }
        }

        public int LadoLargoMm
        {
            get
            {
                return _LadoLargoMm;
            }

            set
            {
                _LadoLargoMm = value;
            }
        }

        public int LadoCortoMm
        {
            get
            {
                return _LadoCortoMm;
            }

            set
            {
                _LadoCortoMm = value;
            }
        }

        public int AreaMm
        {
            get
            {
                // checked makes an overflowing product throw OverflowException instead of
                // wrapping. For example, 122 by 40 gives 4880. Nothing keeps the long side at
                // least as large as the short one.
                return checked(LadoLargoMm * LadoCortoMm);
            }
        }

        public override string ToString()
        {
            // Produces, for example, TamañoConocido ("Logos" {36, 36}). Conversions.ToString
            // formats the integers using the Visual Basic conversion rules.
            return GetType().Name + " (" + '"' + _Descripcion + '"' + " {" + Conversions.ToString(_LadoLargoMm) + ", " + Conversions.ToString(_LadoCortoMm) + "})";
        }
    }
}
