/*
 * Looks up localized text and images in the LocationSet dictionary, building the full address from
 * the key and handing it to LocExtension. The address is fixed, so the same key can give different
 * text here and in HKLocalizeResources.
 */
using System;
using System.Windows.Controls;
using WPFLocalizeExtension.Extensions;

namespace Lorvivex.DigiIdentidad.Localization
{
    public static class LocalizeResources
    {
        private static readonly string _address = "Lorvivex.DigiIdentidad.Localization:LocationSet:{0}";

        public static string GetString(string key)
        {
            // Format is "assembly:dictionary:key", so "Aceptar" becomes
            // "Lorvivex.DigiIdentidad.Localization:LocationSet:Aceptar".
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
