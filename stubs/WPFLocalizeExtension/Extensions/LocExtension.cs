// Stand-in for WPFLocalizeExtension's LocExtension: "{lex:Loc Key}" in XAML and
// GetLocalizedValue<T> in code, resolving "assembly:dictionary:key" through a ResourceManager in
// the culture of LocalizeDictionary.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Reflection;
using System.Resources;
using System.Windows.Markup;
using WPFLocalizeExtension.Engine;

namespace WPFLocalizeExtension.Extensions
{
    [MarkupExtensionReturnType(typeof(object))]
    public class LocExtension : MarkupExtension
    {
        private static readonly Dictionary<string, ResourceManager> _managers = new Dictionary<string, ResourceManager>();

        public LocExtension() { }

        public LocExtension(string key)
        {
            Key = key;
        }

        public string Key { get; set; }

        public override object ProvideValue(IServiceProvider serviceProvider)
        {
            return GetLocalizedValue<object>(Key, null, null);
        }

        /// <summary>
        /// Value of key ("assembly:dictionary:key", "dictionary:key" or "key") in culture, or in
        /// LocalizeDictionary's culture when culture is null. Null when the key is not found or
        /// does not hold a T.
        /// </summary>
        public static T GetLocalizedValue<T>(string key, object target, CultureInfo culture)
        {
            if (String.IsNullOrEmpty(key)) return default(T);
            string[] parts = key.Split(new[] { ':' }, 3);
            string assembly = parts.Length == 3 ? parts[0] : LocalizeDictionary.DefaultAssembly;
            string dictionary = parts.Length >= 2 ? parts[parts.Length - 2] : LocalizeDictionary.DefaultDictionary;
            ResourceManager manager = GetManager(assembly, dictionary ?? "Resources");
            if (manager == null) return default(T);
            object value = manager.GetObject(parts[parts.Length - 1], culture ?? LocalizeDictionary.Instance.Culture);
            return value is T ? (T)value : default(T);
        }

        /// <summary>
        /// The manager of the embedded resource named dictionary (its last name part) in the named
        /// assembly, or in the program's own assembly when none is named.
        /// </summary>
        private static ResourceManager GetManager(string assemblyName, string dictionary)
        {
            Assembly assembly = String.IsNullOrEmpty(assemblyName) ? Assembly.GetEntryAssembly() : Load(assemblyName);
            if (assembly == null) return null;
            string id = assembly.FullName + ":" + dictionary;
            lock (_managers)
            {
                ResourceManager manager;
                if (!_managers.TryGetValue(id, out manager))
                {
                    string suffix = dictionary + ".resources";
                    string resource = assembly.GetManifestResourceNames()
                        .FirstOrDefault(n => n == suffix || n.EndsWith("." + suffix, StringComparison.Ordinal));
                    manager = resource == null ? null : new ResourceManager(resource.Substring(0, resource.Length - ".resources".Length), assembly);
                    _managers[id] = manager;
                }
                return manager;
            }
        }

        private static Assembly Load(string name)
        {
            Assembly loaded = AppDomain.CurrentDomain.GetAssemblies().FirstOrDefault(a => a.GetName().Name == name);
            try
            {
                return loaded ?? Assembly.Load(name);
            }
            catch (System.IO.IOException)
            {
                return null;
            }
        }
    }
}
