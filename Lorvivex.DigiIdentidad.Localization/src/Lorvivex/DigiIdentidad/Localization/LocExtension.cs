namespace Lorvivex.DigiIdentidad.Localization
{
    /// <summary>
    /// XAML form of LocalizeResources: {lc:Loc Key} gives the LocationSet text of Key in the culture
    /// WPFLocalizeExtension currently uses.
    /// </summary>
    public class LocExtension : WPFLocalizeExtension.Extensions.LocExtension
    {
        public LocExtension(string key) : base(string.Format("Lorvivex.DigiIdentidad.Localization:LocationSet:{0}", key)) { }
    }
}
