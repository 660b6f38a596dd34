/*
 * Fetches localized strings and images for a key by inserting the key into a fixed assembly and
 * dictionary address and asking WPFLocalizeExtension's LocExtension for the value of the requested
 * type.
 */
using System;
using System.Drawing;
using WPFLocalizeExtension.Extensions;

namespace Lorvivex.DigiIdentidad.Localization.EditorDeDiccionarios
{
    public class LocalizeResourcesDictionaryEditor
    {
        private static readonly string _address = "Lorvivex.DigiIdentidad.Localization:LocationSetForDictionaryEditor:{0}";

        public static string GetString(string key)
        {
            string fullKey = String.Format(_address, key);
            return LocExtension.GetLocalizedValue<String>(fullKey, null, null);
        }

        /// <summary>
        /// Image here is System.Drawing.Image, because only System.Drawing is imported; the classes
        /// in the parent namespace return the WPF Image control instead.
        /// </summary>
        public static Image GetImage(string key)
        {
            // "About_Label1_Text" becomes
            // "Lorvivex.DigiIdentidad.Localization:LocationSetForDictionaryEditor:About_Label1_Text".
            string fullKey = String.Format(_address, key);
            return LocExtension.GetLocalizedValue<Image>(fullKey, null, null);
        }
    }
}
