// Stand-in for WPFLocalizeExtension's LocalizeDictionary: the culture every lookup uses, the
// default address of keys given without "assembly:dictionary:", and the design-time culture
// attribute of 009's XAML.
using System.Globalization;
using System.Threading;

namespace WPFLocalizeExtension.Engine
{
    public sealed class LocalizeDictionary
    {
        private static readonly LocalizeDictionary _instance = new LocalizeDictionary();
        private CultureInfo _culture;

        private LocalizeDictionary() { }

        public static LocalizeDictionary Instance
        {
            get { return _instance; }
        }

        /// <summary>
        /// Culture of the lookups; until set, the thread's UI culture. Setting it also makes it the
        /// thread's culture and UI culture (009 sets a culture with its own short date pattern).
        /// </summary>
        public CultureInfo Culture
        {
            get { return _culture ?? Thread.CurrentThread.CurrentUICulture; }
            set
            {
                _culture = value;
                Thread.CurrentThread.CurrentCulture = value;
                Thread.CurrentThread.CurrentUICulture = value;
            }
        }

        public static CultureInfo CurrentCulture
        {
            get { return Instance.Culture; }
        }

        /// <summary>
        /// Assembly and dictionary of a key written without them ("{lex:Loc Key}"); until set, the
        /// program's own assembly and its "Resources" dictionary.
        /// </summary>
        public static string DefaultAssembly { get; set; }

        public static string DefaultDictionary { get; set; }

        /// <summary>
        /// The culture a XAML designer shows; at run time the culture is Instance.Culture.
        /// </summary>
        public static string GetDesignCulture(object target)
        {
            return null;
        }

        public static void SetDesignCulture(object target, string value)
        {
        }
    }
}
