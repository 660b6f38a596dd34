/*
 * Checks the localization resources from outside. One test switches the process-wide
 * LocalizeDictionary culture and reads dictionary-editor strings through it. The other test uses
 * reflection to list every public static key property on the key classes and requires each key to
 * resolve to non-empty text or to a stored resource object.
 */
using System.Globalization;
using System.Linq;
using System.Reflection;
using Lorvivex.DigiIdentidad.Localization;
using Lorvivex.DigiIdentidad.Localization.DigiIdentidad;
using Lorvivex.DigiIdentidad.Localization.EditorDeDiccionarios;
using WPFLocalizeExtension.Engine;
using Xunit;

public class LocalizationTests
{
    [Fact]
    public void DictionaryEditorTextFollowsTheCultureTheEditorSets()
    {
        CultureInfo before = LocalizeDictionary.Instance.Culture;
        try
        {
            // As 014's Main does with its "es-ES" / "en-GB" argument.
            LocalizeDictionary.Instance.Culture = new CultureInfo("es-ES");
            Assert.Equal("Cargar", LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_New_CmdLoadClientText));
            Assert.Equal("Editor de diccionarios", LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_New_MeText));

            // The code shows no English text for these keys, so en-GB has no resources of its
            // own and falls back to the neutral (Spanish) ones instead of giving nothing.
            LocalizeDictionary.Instance.Culture = new CultureInfo("en-GB");
            Assert.Equal("Cargar", LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_New_CmdLoadClientText));
        }
        finally
        {
            // LocalizeDictionary.Instance is shared by every test in the process, so the saved
            // culture is put back even when an assertion above throws.
            LocalizeDictionary.Instance.Culture = before;
        }
    }

    [Fact]
    public void EveryKeyResolvesToAValue()
    {
        PropertyInfo[] keys = typeof(ResourceKeys).GetProperties(BindingFlags.Public | BindingFlags.Static);
        // Guards the checks below: if reflection found no keys, the unresolved array would be
        // empty and Assert.Empty would pass without testing anything.
        Assert.True(keys.Length > 1000);
        // A key counts as resolved when the string lookup gives text or when LocationSet's
        // ResourceManager holds an object under that name. The object case covers non-string
        // entries such as images, and the Cabecera check below confirms that one of them really is
        // a Bitmap.
        string[] unresolved = keys
            .Select(p => (string)p.GetValue(null))
            .Where(k => string.IsNullOrEmpty(LocalizeResources.GetString(k)) && LocationSet.ResourceManager.GetObject(k) == null)
            .ToArray();
        Assert.Empty(unresolved);
        Assert.IsType<System.Drawing.Bitmap>(LocationSet.Cabecera);

        // Editor keys have no object fallback: each must give non-empty text from
        // LocalizeResourcesDictionaryEditor in the current culture.
        string[] emptyEditorKeys = typeof(ResourceKeysDictioraryEditor).GetProperties(BindingFlags.Public | BindingFlags.Static)
            .Select(p => (string)p.GetValue(null))
            .Where(k => string.IsNullOrEmpty(LocalizeResourcesDictionaryEditor.GetString(k)))
            .ToArray();
        Assert.Empty(emptyEditorKeys);

        // The main window's {x:Static resx:Resources.Key} texts.
        string[] emptyMainWindowTexts = typeof(Lorvivex.DigiIdentidad.My.Resources.Resources).GetProperties(BindingFlags.Public | BindingFlags.Static)
            .Where(p => p.PropertyType == typeof(string))
            .Where(p => string.IsNullOrEmpty((string)p.GetValue(null)))
            .Select(p => p.Name)
            .ToArray();
        Assert.Empty(emptyMainWindowTexts);
    }
}
