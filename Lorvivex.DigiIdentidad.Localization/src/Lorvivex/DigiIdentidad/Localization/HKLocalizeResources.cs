/*
 * Resolves keys against the HKLocationSet dictionary: each method formats the key into an
 * assembly:dictionary:key address and has LocExtension return the localized value, either as a
 * string or as a WPF Image control.
 */
using System;
using System.Windows.Controls;
using WPFLocalizeExtension.Extensions;

namespace Lorvivex.DigiIdentidad.Localization
{
    public static class HKLocalizeResources
    {
        private static readonly string _address = "Lorvivex.DigiIdentidad.Localization:HKLocationSet:{0}";

        public static string GetString(string key)
        {
            // "Salir" becomes "Lorvivex.DigiIdentidad.Localization:HKLocationSet:Salir".
            string fullKey = String.Format(_address, key);
            return LocExtension.GetLocalizedValue<String>(fullKey, null, null);
        }

        public static Image GetImage(string key)
        {
            string fullKey = String.Format(_address, key);
            return LocExtension.GetLocalizedValue<Image>(fullKey, null, null);
        }
    }
}
